Option Strict On
Option Explicit On
''' <summary>
''' Modelo simplificado de pérdidas de propagación punto a punto.
''' Incluye: espacio libre, difracción por arista única y troposcatter.
''' </summary>
Public Module cITMCalculator

    Public Enum PropagationMode
        LineOfSight = 1
        Diffraction = 2
        Troposcatter = 3
    End Enum

    Public Structure ITMResult
        Public LossDb As Double
        Public Mode As PropagationMode
        Public DebugInfo As String
        Public Lfs As Double         ' Pérdida en espacio libre
        Public Ld As Double          ' Pérdida por difracción
        Public Lts As Double         ' Pérdida troposférica (no usada en modelo simplificado)
        Public dLoS_km As Double     ' Distancia de línea visual
    End Structure

    ''' <summary>
    ''' Calcula la atenuación de propagación para un trayecto.
    ''' </summary>
    ''' <param name="freqMHz">Frecuencia en MHz</param>
    ''' <param name="hTx">Altura transmisor en metros (cota MDT)</param>
    ''' <param name="hRx">Altura receptor en metros (cota MDT)</param>
    ''' <param name="dTotal_m">Distancia del trayecto en metros</param>
    ''' <param name="perfil">Lista de cotas MDT a lo largo del perfil</param>
    Public Function ComputePathLoss(freqMHz As Double, hTx As Double, hRx As Double,
                                     dTotal_m As Double, perfil As List(Of Double)) As ITMResult
        Dim res As New ITMResult

        Dim d_km As Double = dTotal_m / 1000.0
        Dim lambda_m As Double = 300.0 / freqMHz

        ' 1. Distancia de línea visual
        Dim dLos_km As Double = 4.12 * (Math.Sqrt(hTx) + Math.Sqrt(hRx))

        ' 2. Pérdida en espacio libre – en dB
        Dim Lfs As Double = 32.45 + 20 * Math.Log10(freqMHz) + 20 * Math.Log10(d_km)

        res.dLoS_km = dLos_km
        res.Lfs = Lfs

        ' 3. Pérdida por difracción (Ld)
        Dim ld As Double = ComputeDiffractionLR(d_km, freqMHz, hTx, hRx, perfil)
        Dim Lte As Double = Lfs + ld

        ' Any positive diffraction loss selects Diffraction mode; 0 means line of sight and Ld
        ' stays 0.
        If ld > 0 Then
            res.Ld = ld
            res.LossDb = Lfs + ld
            res.Mode = PropagationMode.Diffraction
            res.DebugInfo = $"Difracción. Lfs={Lfs:N2}, Ld={ld:N2}, Total={Lte:N2}"
            Return res
        End If

        ' Línea de vista
        res.LossDb = Lfs
        res.Mode = PropagationMode.LineOfSight

        Return res
    End Function

#Region "ITM Helpers"

    ''' <summary>
    ''' Calcula la atenuación por difracción en arista única sobre el perfil real,
    ''' tomando el punto con mayor parámetro de difracción.
    ''' </summary>
    Private Function ComputeDiffractionLR(d_km As Double, freqMHz As Double,
                                          hTx As Double, hRx As Double,
                                          perfil As List(Of Double)) As Double
        Dim lambda_m As Double = 300.0 / freqMHz
        Dim d_m As Double = d_km * 1000.0

        ' Calcular parámetro h*W máximo sobre todos los puntos del perfil
        ' h = altura del obstáculo sobre la línea directa
        Dim maxhW As Double = -999.0
        ' El perfil tiene puntos equiespaciados; necesitamos las distancias a cada punto
        For iPt As Integer = 1 To perfil.Count - 2
            ' Assumes perfil holds equally spaced samples from transmitter to receiver over d_m.
            Dim distO_m As Double = CDbl(iPt) / CDbl(perfil.Count - 1) * d_m
            Dim distR_m As Double = d_m - distO_m

            ' Altura de la línea directa a esa distancia (interpolación lineal)
            Dim hLDirecta_m As Double = hTx - (hTx - hRx) * (distO_m / d_m)
            Dim hObst_m As Double = perfil(iPt)
            Dim hh As Double = hObst_m - hLDirecta_m  ' altura obstáculo sobre línea directa

            ' Parámetro de Fresnel W
            Dim Wfr As Double = Math.Sqrt(2.0 * (distO_m + distR_m) / (lambda_m * (distO_m * distR_m)))
            Dim hW As Double = hh * Wfr

            If hW > maxhW Then maxhW = hW
        Next

        ' Atenuación por difracción si el parámetro supera -0.78
        ' J(x) = 6.9 + 20*log10(sqrt((x-0.1)^2 +1) + x - 0.1)
        If maxhW <= -0.78 Then Return 0 ' fuera de la zona de difracción, línea de vista

        ' Example: hW = 0 gives 6.9 + 20·log10(0.905) ≈ 6.0 dB.
        Return 6.9 + 20 * Math.Log10(Math.Sqrt((maxhW - 0.1) ^ 2 + 1) + maxhW - 0.1)
    End Function

    ''' <summary>
    ''' Calcula pérdida adicional por troposcatter (modelo simplificado).
    ''' Devuelve la pérdida adicional en dB.
    ''' </summary>
    Private Function ComputeTroposcatterLR(d_km As Double, freqMHz As Double,
                                           hTx As Double, hRx As Double,
                                           bRealista As Double) As Double
        Dim Ls As Double ' loss in dB

        ' A nonzero bRealista selects the angle-based variant; 0 selects the basic one.
        If bRealista <> 0 Then
            Ls = ComputeTroposcatterLR_ITM(d_km, freqMHz, hTx, hRx)
        Else
            Ls = ComputeTroposcatterLR_basico(d_km, freqMHz, hTx, hRx)
        End If

        Return Ls
    End Function

    Private Function ComputeTroposcatterLR_basico(d_km As Double, freqMHz As Double,
                                            hTx As Double, hRx As Double) As Double
        Dim bp_xh As Double = d_km / 4.0
        Dim ls = 190.0 + 20.0 * Math.Log10(freqMHz) + 0.573 * bp_xh + 20.0 * Math.Log10(d_km)
        Return ls
    End Function

    Private Function ComputeTroposcatterLR_ITM(d_km As Double, freqMHz As Double,
                                            hTxAbs As Double, hRxAbs As Double) As Double
        ' Lt = 190.1 + 20*log10(f) + 0.573*d + 20*log10(chi)
        ' donde chi es el ángulo de dispersión troposférica

        ' trabajamos en km
        Dim hTx As Double = hTxAbs / 1000.0
        Dim hRx As Double = hRxAbs / 1000.0

        ' Radio efectivo de la Tierra: a_e = 4/3 * a
        Dim aEff As Double = 6370.0 * 4.0 / 3.0  ' en km

        ' Ángulo de dispersión
        Dim chi As Double = (hTx + hRx - d_km * d_km / (2.0 * aEff)) / d_km

        ' The clamp keeps Log10 finite, since chi ≤ 0 would give NaN or -Infinity. Example: 0.1 km
        ' heights over 100 km give (0.2 - 0.589) / 100 < 0, so the clamp applies.
        If chi < 0.0001 Then chi = 0.0001

        '  Pérdida por troposcatter en dB
        Dim Lts As Double = 190.1 + 20.0 * Math.Log10(freqMHz) + 0.573 * d_km + 20.0 * Math.Log10(chi)

        Return Lts

    End Function

#End Region

End Module
