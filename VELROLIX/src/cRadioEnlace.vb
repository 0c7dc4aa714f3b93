' Grades one radio link from 0 to 3. ClasificarEnlaceRF copies the ITM losses, works out the power
' budget and stores the grade in Clasificacion, using the Fresnel results from a cFresnelAnalyser.
Imports ESRI.ArcGIS.Carto
Imports System.Data.OleDb
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ArcMapUI

Public Class cRadioEnlace

    Sub New()
    End Sub


    Public Property Clasificacion As Integer
    Public EIRP As Double
    Public Lfs As Double
    Public Ld As Double
    Public Lts As Double
    Public Property LossDb As Double
    Public Property Prx As Double
    Public Property margenRF As Double
    Public Property intrFresnel60 As Double
    Public Property margen_geom As Double
    Public Property modo As cITMCalculator.PropagationMode
    Public Property IRU As cIRU
    Public Property IMU As cIMU

    Function ClasificarEnlaceRF(ByVal oIRU As cIRU, ByVal oIMU As cIMU, ByVal anal As cFresnelAnalyser) As Integer
        Dim oLnk As cITMCalculator.ITMResult = oIRU.oITMResult
        IMU = oIMU
        IRU = oIRU
        Lfs = oLnk.Lfs
        Ld = oLnk.Ld
        Lts = oLnk.Lts
        LossDb = oLnk.LossDb
        ' E.g. 30 dBm, 2 dB cable and 15 dBi give 43 dBm EIRP; with 15 dBi, 2 dB and 120 dB loss
        ' Prx is -64 dBm, leaving 26 dB over a -90 dBm sensitivity.
        EIRP = oIRU.PotenciaTx_dBm - oIRU.PerdidasCableTx_dB + oIRU.GananciaTx_dBi
        Prx = EIRP + oIMU.GananciaRx_dBi - oIMU.PerdidasCableRx_dB - oLnk.LossDb
        margenRF = Prx - oIMU.Sensibilidad_dBm
        intrFresnel60 = anal.MaxIntrusionFi
        margen_geom = anal.MargenMinimo
        modo = oLnk.Mode

        ' Tested from worst to best and the first match wins, so a 5 dB margin with 2% intrusion
        ' gets 2.
        If margenRF < 0 Or modo = cITMCalculator.PropagationMode.Troposcatter Or intrFresnel60 > 30 _
                Or margen_geom < -1 Then
            Clasificacion = 0
            Return 0
        ElseIf margenRF < 3 Or intrFresnel60 > 10 _
            Or (modo = cITMCalculator.PropagationMode.Diffraction And oLnk.Ld > 10) Then
            Clasificacion = 1
            Return 1
        ElseIf margenRF < 8 Or intrFresnel60 > 3 Then
            Clasificacion = 2
            Return 2
        Else
            Clasificacion = 3
            Return 3
        End If
    End Function
End Class
