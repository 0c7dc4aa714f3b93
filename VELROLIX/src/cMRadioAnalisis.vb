' Measures how far the terrain profile cuts into a link's Fresnel zones. For every MDT point it
' finds the connection-line point and four Fresnel boundary points at the same distance L.
' CalcularIntrusionFresnel turns each pair of boundaries into an intrusion percentage, and the
' running maxima, counts and smallest clearance go into a cFresnelAnalyser, along with one row per
' point.
Option Compare Text

Public Module cMRadioAnalisis
    ''' <summary>
    ''' Analizar calado geometrico de la RF
    ''' </summary>
    ''' <returns> objeto cFresnelAnalyser con los resultados</returns>
    Public Function AnalizarIntrusionFresnel_Geometrica(ByVal oIRU As cIRU, ByVal iPercent As Integer) As cFresnelAnalyser
        ' Any exception, including First finding no match, shows the stack trace in a message box
        ' and the function returns Nothing.
        Try
            Dim oAnal As New cFresnelAnalyser
            Dim lMDT As List(Of cPuntsMDT) = oIRU.oLiniaPerfilMDT.lpuntosPerfilMDT
            Dim lFres As List(Of cPuntFresnel) = oIRU.oLiniaFresnel.lpuntosFresnel
            Dim fMaxIntrF100 As Double = 0
            Dim fMaxIntrFi As Double = 0
            ' Starts at Double.MaxValue so the first point replaces it; with an empty profile
            ' MargenMinimo stays Double.MaxValue and PuntoCriticoL stays 0.
            Dim fMinMargen As Double = Double.MaxValue
            Dim fPuntoCriticoL As Double = 0
            Dim iNumPuntosIntrF100 As Integer = 0
            Dim iNumPuntosIntrFi As Integer = 0

            ' Negative FresnelPercent marks the upper (s) boundary and positive the lower (i),
            ' both for the full zone and for the requested iPercent zone.
            Dim aF100s As List(Of cPuntFresnel) = lFres.FindAll(Function(w) w.FresnelPercent = -100)
            Dim aF100i As List(Of cPuntFresnel) = lFres.FindAll(Function(w) w.FresnelPercent = 100)
            Dim aFis As List(Of cPuntFresnel) = lFres.FindAll(Function(w) w.FresnelPercent = -iPercent)
            Dim aFii As List(Of cPuntFresnel) = lFres.FindAll(Function(w) w.FresnelPercent = iPercent)


            For Each oPunto As cPuntsMDT In lMDT
                Dim L_pto As Object = oPunto.L
                Dim MDT_z As Object = oPunto.Z
                ' Every MDT point needs a connection point and a point in each of the four Fresnel
                ' lists at the same L, otherwise First throws.
                Dim oPtoConexio As Object = oIRU.oLiniaConexio.lPunts.First(Function(w) w.L = L_pto)
                Dim Z_ptoConexio As Object = oPtoConexio.Z
                Dim Z_f100_s As Object = aF100s.First(Function(w) w.oPuntoConexionAsociado.L = L_pto)
                Dim Z_f100_i As Object = aF100i.First(Function(w) w.oPuntoConexionAsociado.L = L_pto)
                Dim Z_fi_s As Object = aFis.First(Function(w) w.oPuntoConexionAsociado.L = L_pto)
                Dim Z_fi_i As Object = aFii.First(Function(w) w.oPuntoConexionAsociado.L = L_pto)
                Dim IntrF100 As Double = CalcularIntrusionFresnel(MDT_z, Z_f100_s.Z, Z_f100_i.Z)
                Dim Intr60 As Double = CalcularIntrusionFresnel(MDT_z, Z_fi_s.Z, Z_fi_i.Z)
                If IntrF100 > fMaxIntrF100 Then fMaxIntrF100 = IntrF100
                If Intr60 > fMaxIntrFi Then fMaxIntrFi = Intr60
                If IntrF100 > 0 Then iNumPuntosIntrF100 += 1
                If Intr60 > 0 Then iNumPuntosIntrFi += 1

                ' Clearance is the lower iPercent boundary minus the terrain, e.g. 105 - 102 = 3,
                ' and it goes negative once terrain rises above that boundary.
                Dim margen As Object = Z_fi_i.Z - MDT_z
                ' Strict < keeps the first of several equal minima as the critical L.
                If margen < fMinMargen Then
                    fMinMargen = margen
                    fPuntoCriticoL = L_pto
                End If

                oAnal.Detalle.Add(New AnalisisFresnelFila With
                                  {
                                 .L = L_pto, .MDT = MDT_z, .ZRayo = Z_ptoConexio, .F100Sup = Z_f100_s.Z,
                                  .F100Inf = Z_f100_i.Z, .FiSup = Z_fi_s.Z, .FiInf = Z_fi_i.Z,
                                  .IntrF100 = IntrF100, .IntrFi = Intr60, .Margen = margen
                                   })


            Next

            oAnal.MaxIntrusionF100 = fMaxIntrF100
            oAnal.MaxIntrusionFi = fMaxIntrFi
            oAnal.MargenMinimo = fMinMargen
            oAnal.PuntoCriticoL = fPuntoCriticoL
            oAnal.NumPuntos = lMDT.Count
            oAnal.NumPuntosIntrusionF100 = iNumPuntosIntrF100
            oAnal.NumPuntosIntrusionFi = iNumPuntosIntrFi
            Return oAnal
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Linear position of the terrain between the boundaries: with inf 100 and sup 110, terrain 104
    ''' gives 40, 99 gives 0 and 115 is capped at 100.
    ''' </summary>
    Friend Function CalcularIntrusionFresnel(MDT_z As Double, Z_f_sup As Double, Z_f_inf As Double) As Double
        'consideramos que la zona de Fresnel ocupara entre el 0% y el 100% cuando MDT_z=Z_f_inf y MDT_z=Z_f_sup respectivamente

        If Z_f_sup <= Z_f_inf Then Return 0 'no hi ha fresnel, no hi pot haver intrusio
        Dim Rang_fresnel = Z_f_sup - Z_f_inf
        Dim Rang_intr = MDT_z - Z_f_inf
        If Rang_intr <= 0 Then Return 0 'el punt es sota de Fresnel inferior
        If Rang_intr >= Rang_fresnel Then Return 100 'el punt es igual o per sobre del sup fresnel

        Return Rang_intr / Rang_fresnel * 100 'intrusio en %
    End Function


End Module
