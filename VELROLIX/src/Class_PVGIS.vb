' Builds a query for a PVGIS PVcalc endpoint, whose base address comes from settings, then fetches
' the JSON reply and maps it into a cPVGISResult object graph. GetPVGISAsync first turns decimal
' commas into dots and adds the optimal-angles flag when asked. It then walks fixed JSON paths to
' fill the location, meteo, mounting and module objects, a month-keyed energy dictionary and the
' yearly total. ToText turns a result filled this way into a multi-line report.
Option Compare Text

Imports System.Net.Http
Imports Newtonsoft.Json.Linq

Public Class cPVGis

    Private Shared ReadOnly http As New HttpClient()


    ''' <summary>
    ''' Every figure arrives as text, so the caller controls its formatting. If the reply lacks any
    ''' of the input paths indexed below, a chained lookup lands on Nothing and the exception
    ''' reaches the awaiting caller.
    ''' </summary>
    Public Shared Async Function GetPVGISAsync(lat As String, lon As String, peakpower As String, loss As String, angle As String, aspect As String, Optional optimalAngles As Boolean = False) As Task(Of cPVGISResult)


        ' A comma decimal such as "40,4" becomes "40.4", so the query string always uses dot
        ' decimals whatever culture produced the text.
        lat = Replace(lat, ",", ".")
        lon = Replace(lon, ",", ".")
        peakpower = Replace(peakpower, ",", ".")
        loss = Replace(loss, ",", ".")
        angle = Replace(angle, ",", ".")
        aspect = Replace(aspect, ",", ".")


        ' The settings value is placed in front exactly as stored, so it must end with a slash.
        ' For example, a base ending in "/api/" gives ".../api/PVcalc?lat=40.4&...".
        ' outputformat=json is what makes the JObject parse below possible.
        Dim url As String = $"{My.Settings.sPVGISUrl}PVcalc?lat={lat}&lon={lon}&peakpower={peakpower}&loss={loss}&angle={angle}&aspect={aspect}&outputformat=json"


        ' When the flag is set, the angles read later come from the reply's inputs section, which
        ' holds the slope and azimuth the service actually used.
        If optimalAngles = True Then
            url = url & "&optimalangles=1"

        End If

        Using client As New HttpClient()
            Dim response As HttpResponseMessage = Await client.GetAsync(url)
            Dim json As String = Await response.Content.ReadAsStringAsync()

            Dim jsonObj As JObject = JObject.Parse(json)

            Dim result = New cPVGISResult()

            result.Location = New cLocationData
            With result.Location

                .Latitude = CDbl(jsonObj("inputs")("location")("latitude"))
                .Longitude = CDbl(jsonObj("inputs")("location")("longitude"))
                .Elevation = CDbl(jsonObj("inputs")("location")("elevation"))
            End With

            result.MeteoData = New cMeteoData
            With result.MeteoData
                .RadiationDB = CStr(jsonObj("inputs")("meteo_data")("radiation_db"))
                .MeteoDB = CStr(jsonObj("inputs")("meteo_data")("meteo_db"))
                .YearMin = CInt(jsonObj("inputs")("meteo_data")("year_min"))
                .YearMax = CInt(jsonObj("inputs")("meteo_data")("year_max"))
                .UseHorizon = CBool(jsonObj("inputs")("meteo_data")("use_horizon"))
                .HorizonDB = CStr(jsonObj("inputs")("meteo_data")("horizon_db"))
            End With

            ' En la clase que devuelve el resultado
            result.MountingSystem = New cMountingSystem()

            result.MountingSystem.Fixed = New cFixedSystem()
            With result.MountingSystem.Fixed
                .Type = CStr(jsonObj("inputs")("mounting_system")("fixed")("type"))
                .Slope = New AngleValue
                With .Slope
                    .Value = CDbl(jsonObj("inputs")("mounting_system")("fixed")("slope")("value"))
                    .Optimal = CBool(jsonObj("inputs")("mounting_system")("fixed")("slope")("optimal"))
                End With
                .Azimuth = New AngleValue
                With .Azimuth
                    .Value = CDbl(jsonObj("inputs")("mounting_system")("fixed")("azimuth")("value"))
                    .Optimal = CBool(jsonObj("inputs")("mounting_system")("fixed")("azimuth")("optimal"))
                End With
            End With

            result.PVModule = New cPVModule()
            With result.PVModule

                ' A missing or null technology token converts to Nothing, and If replaces it with
                ' an empty string, so Technology is never Nothing after this call.
                .Technology = If(CStr(jsonObj("inputs")("pv_module")("technology")), "")
                .peakpower = CDbl(jsonObj("inputs")("pv_module")("peak_power"))
                .SystemLoss = CDbl(jsonObj("inputs")("pv_module")("system_loss"))


            End With

            ' The angles are read from the mounting system inputs, since the totals hold only energy
            ' and irradiation figures. If either value is absent, the "?." leaves that property as Nothing.
            Dim FIXED As Object = jsonObj("outputs")("totals")("fixed")
            ' Slope and Azimuth are filled only when the outputs carry a fixed-system totals
            ' block; otherwise both stay Nothing.
            If FIXED IsNot Nothing Then
                result.Slope = jsonObj("inputs")("mounting_system")("fixed")("slope")?("value")?.Value(Of Double)()
                result.Azimuth = jsonObj("inputs")("mounting_system")("fixed")("azimuth")?("value")?.Value(Of Double)()
            End If


            ' The monthly array must hold at least 12 entries in January-first order. Month 1
            ' reads element 0 and month 12 reads element 11, and each is stored under keys 1 to
            ' 12.
            Dim monthlyData As JArray = jsonObj("outputs")("monthly")("fixed")
            For month As Integer = 1 To 12
                Dim eM As Double = CDbl(monthlyData(month - 1)("E_m"))
                result.Monthly(month) = eM

            Next

            Dim fixedOutput As Object
            fixedOutput = jsonObj("outputs")("totals")("fixed")

            If fixedOutput IsNot Nothing Then
                ' fixedOutput is typed Object, so this lookup is late-bound and the token's value
                ' is converted to Double? on assignment. A missing E_y leaves Yearly as Nothing.
                result.Yearly = fixedOutput("E_y")?.Value
            End If

            Return result

        End Using

    End Function
End Class

''' <summary>
''' Holds one parsed reply. Monthly starts empty and is keyed by month number from 1 to 12.
''' </summary>
Public Class cPVGISResult

    Public Property Slope As Double?
    Public Property Azimuth As Double?
    Public Property Yearly As Double?
    Public Property Monthly As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)()

    Public Property Location As cLocationData

    Public Property PVModule As cPVModule
    Public Property MeteoData As cMeteoData
    Public Property MountingSystem As cMountingSystem
    Public Property EconomicData As cEconomicData

    ''' <summary>
    ''' Location and MeteoData are dereferenced directly, so they must be set, as GetPVGISAsync
    ''' does. Nullable values that are Nothing print as empty text.
    ''' </summary>
    Public Function ToText() As String
        Dim result As String = ""

        result = result & "Resultados PVGIS" & vbCrLf

        result = result & "Inputs: " & vbCrLf
        result = result & "--------------------------" & vbCrLf
        result = result & "1-Location:" & vbCrLf

        result = result & "  Latitude : " & Me.Location.Latitude & vbCrLf
        result = result & "  Longitude : " & Me.Location.Longitude & vbCrLf
        result = result & "  Elevation : " & Me.Location.Elevation & vbCrLf

        result = result & "--------------------------" & vbCrLf
        result = result & "2-MeteoData:" & vbCrLf
        result = result & "  HorizonDB : " & Me.MeteoData.HorizonDB & vbCrLf
        result = result & "  MeteoDB : " & Me.MeteoData.MeteoDB & vbCrLf
        result = result & "  RadiationDB : " & Me.MeteoData.RadiationDB & vbCrLf
        result = result & "  UseHorizon : " & Me.MeteoData.UseHorizon & vbCrLf

        result = result & "--------------------------" & vbCrLf
        result = result & $"Inclinación óptima: {Me.Slope}°{vbCrLf}"
        result = result & $"Azimuth óptimo: {Me.Azimuth}°{vbCrLf}"
        result = result & $"Producción anual: {Me.Yearly} kWh/kWp{vbCrLf}"
        result = result & "--------------------------" & vbCrLf

        result = result & vbCrLf & "Producción mensual:" & vbCrLf

        ' Months missing from the dictionary are skipped. Present values print with one decimal
        ' under the current culture, so 123.45 in month 3 gives "Mes 03: 123.5 kWh/kWp".
        For i As Integer = 1 To 12
            If Me.Monthly.ContainsKey(i) Then
                result = result & $"Mes {i:00}: {Me.Monthly(i):0.0} kWh/kWp" & vbCrLf
            End If
        Next
        Return result
    End Function

End Class
Public Class cPVModule
    Public Property Technology As String
    Public Property peakpower As Double?
    Public Property SystemLoss As Double?
End Class
Public Class cLocationData

    Public Property Latitude As Double?
    Public Property Longitude As Double?
    Public Property Elevation As Double?

End Class

Public Class cMeteoData

    Public Property RadiationDB As String
    Public Property MeteoDB As String
    Public Property YearMin As Integer
    Public Property YearMax As Integer
    Public Property UseHorizon As Boolean
    Public Property HorizonDB As String

End Class


Public Class cMountingSystem

    ''' <summary>
    ''' Typed Object, so member access on it is late-bound. GetPVGISAsync stores a cFixedSystem
    ''' here.
    ''' </summary>
    Public Property Fixed As Object

End Class


Public Class cFixedSystem

    Public Property Slope As AngleValue
    Public Property Azimuth As AngleValue
    Public Property Type As String
End Class


''' <summary>
''' Value and Optimal are copied from the slope or azimuth node of the fixed mounting-system inputs.
''' </summary>
Public Class AngleValue

    Public Property Value As Double?
    Public Property Optimal As Boolean?
End Class

Public Class cEconomicData

    Public Property SystemCost As Double?
    Public Property Interest As Double?
    Public Property Lifetime As Double?

End Class
Class LocationData
    Public Property Latitude As Double
    Public Property Longitude As Double
    Public Property Elevation As Double

End Class
