' Models a circular pipe laid in a trapezoidal excavation. It turns the stored dimensions into
' polygons for the whole excavation and for its fill zones, draws them in a PictureBox, and loads
' or saves a list of such sections in the geodatabase table Tab_SeccionesTipo. Stored lengths are
' in metres and the diameter is in millimetres; the geometry converts both to centimetres, with
' the origin at the centre of the excavation floor and heights as negative Y. CalcularSecTipo
' fills SeccionGlobal, HCorteMat1, HCorteMat2 and lCamadas, building each zone through
' GetHPointsMaterial and CalculaLBase, and DibujaSeccionTipo then draws that state. Guardar
' replaces the table's rows inside one transaction, GetListOfSeccionesTipo reads them back, and
' GetDicofSeccionesTipo keys that list by ID.
Option Compare Text

Imports System
Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Geodatabase


Public Class cTab_SeccionesTipo
    ''' <summary>
    ''' Key used by GetDicofSeccionesTipo and stored in the ID column.
    ''' </summary>
    Public Property ID As Int32
    Public Property Nom As String

    Public booH2Fija As Boolean 'True: H2 és fixa; False: H2 és calculat automàticament

    Public Property lMateriales As New List(Of String)
    'En principi 4 valors. Possible ampliació. Els 4 primers índex des 10cm són: 
    '1: terra vegetal
    '2: tierra adecuada (pedraplen)
    '3: explancada (GC)
    '4 material complementari
    '0: Terreny
    '-1: sin material (estructura)

    Public SeccionGlobal() As PointF
    ''' <summary>
    ''' Zone boundary heights in cm above the floor. CalcularSecTipo sets the first two. The third
    ''' is stored as H3Corte and, when it is greater than HCorteMat2, splits off a fourth zone.
    ''' </summary>
    Public HCorteMat1 As Double
    Public HCorteMat2 As Double
    Public HCorteMat3 As Double
    Public LTopoZanjaReal As Single 'Topo del perfil de zanja real
    ''' <summary>
    ''' These lengths, through LTotalMax, are multiplied by 100 in the geometry, except the slopes,
    ''' Alfa and DExt_mm. A stored 0.1 therefore becomes 10 cm, drawn as 10 pixels.
    ''' </summary>
    Public BaseCama As Double = 0.1
    Public H1Extra As Double = 0
    ''' <summary>
    ''' Angle in degrees enclosed below the pipe centre by the two radii that DibujaSeccionTipo
    ''' draws. 180 makes them one horizontal diameter, and it also sets the height of zone 1.
    ''' </summary>
    Public Alfa As Double = 180.0
    ''' <summary>
    ''' Rise per unit of run, so the horizontal run is height / slope. PendTalud1 applies up to
    ''' HCambioTalude, and PendTalud2 applies above it.
    ''' </summary>
    Public PendTalud1 As Double = 1.0
    Public PendTalud2 As Double = 1.0
    Public Recobrimento As Double = 0.1
    Public HCambioTalude As Double = 1.0
    Public HTVegetal As Double = 0.1
    Public SobreAnchoBase As Double = 0.1
    Public SobreAnchoTV As Double = 0.1
    ''' <summary>
    ''' Divided by 10 to give the diameter in cm; the default 100 gives 10.
    ''' </summary>
    Public DExt_mm As Double = 100
    Public ProfTotal As Double = 2
    ''' <summary>
    ''' Reset to (0,0) by CalcularSecTipo and by CalculaLBase; it is the origin of the section
    ''' coordinates.
    ''' </summary>
    Public EixPointF As New PointF
    ''' <summary>
    ''' Drawn as two red verticals at ±LTotalMax*50 px from the axis, so the default 5 spans 500 cm.
    ''' </summary>
    Public LTotalMax As Double = 5

    ''' <summary>
    ''' Replaced as a whole by CalcularSecTipo and drawn in list order by DibujaSeccionTipo.
    ''' </summary>
    Public lCamadas As New List(Of cCamada)
    ''' <summary>
    ''' Stored as Int16 columns. CalcularSecTipo copies ComputaV1 to zone 1, ComputaV2 to zone 2,
    ''' and ComputaV3 to zones 3 and 4.
    ''' </summary>
    Public ComputaV0 As Int16 = 1
    Public ComputaV1 As Int16 = 1
    Public ComputaV2 As Int16 = 1
    Public ComputaV3 As Int16 = 1
    Public Marcoglobal() As PointF



    ''' <summary>
    ''' Copy constructor. The materials are copied; the zones (lCamadas) are shared with aSecTipo,
    ''' so editing one section's zones changes the other's. booH2Fija, SeccionGlobal, EixPointF,
    ''' Marcoglobal and LTopoZanjaReal are not copied. Passing Nothing gives an instance with the
    ''' defaults.
    ''' </summary>
    Public Sub New(aSecTipo As cTab_SeccionesTipo)
        If aSecTipo Is Nothing Then Exit Sub
        With Me
            .Nom = aSecTipo.Nom
            .BaseCama = aSecTipo.BaseCama
            .H1Extra = aSecTipo.H1Extra
            .SobreAnchoBase = aSecTipo.SobreAnchoBase
            .Alfa = aSecTipo.Alfa
            .Recobrimento = aSecTipo.Recobrimento
            .HCambioTalude = aSecTipo.HCambioTalude
            .HTVegetal = aSecTipo.HTVegetal
            .SobreAnchoTV = aSecTipo.SobreAnchoTV
            .PendTalud1 = aSecTipo.PendTalud1
            .PendTalud2 = aSecTipo.PendTalud2
            .LTotalMax = aSecTipo.LTotalMax
            .lCamadas = aSecTipo.lCamadas

            .lMateriales = New List(Of String)(aSecTipo.lMateriales)
            .HCorteMat1 = aSecTipo.HCorteMat1
            .HCorteMat2 = aSecTipo.HCorteMat2
            .HCorteMat3 = aSecTipo.HCorteMat3
            .ID = aSecTipo.ID
            .DExt_mm = aSecTipo.DExt_mm
            .ProfTotal = aSecTipo.ProfTotal
            .ComputaV0 = aSecTipo.ComputaV0
            .ComputaV1 = aSecTipo.ComputaV1
            .ComputaV2 = aSecTipo.ComputaV2
            .ComputaV3 = aSecTipo.ComputaV3


        End With

    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns Nom, which WinForms list and combo controls show as the item text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nom
    End Function

    ''' <summary>
    ''' Reads the bed, cover, slope-length and width values from aSecTipo, but takes booH2Fija,
    ''' HCambioTalude, HCorteMat3 and lMateriales from Me, and GetHPointsMaterial uses Me's fields.
    ''' Results go to Me (SeccionGlobal, HCorteMat1, HCorteMat2, lCamadas, EixPointF). Only DExt_mm
    ''' and ProfTotal are written back to aSecTipo. ZBaseDanja is the elevation in metres that each
    ''' zone's cm height is added to.
    ''' </summary>
    Public Sub CalcularSecTipo(aSecTipo As cTab_SeccionesTipo, DExt_mm As Double, ProfTot As Double, ZBaseDanja As Double)
        Try
            With aSecTipo
                .DExt_mm = DExt_mm
                .ProfTotal = ProfTot

                Dim cx = 0.0F
                Dim cy = 0.0F
                EixPointF.X = cx : EixPointF.Y = cy
                'Diàmetre exterior en mig cm
                Dim DExt_12 As Single = CSng(.DExt_mm / 10)
                'Cota base cama superior:
                Dim H0 = CSng(.BaseCama * 100)
                'Sobre Ample base total (L)
                Dim LSobreAmpleBaseTotal As Single = CSng(.SobreAnchoBase * 100)
                'Pendent 1 
                Dim Pend1 As Single = CSng(.PendTalud1)
                'Pendent 2
                Dim Pend2 As Single = CSng(.PendTalud2)
                'Punt de pas del ser eix:
                Dim Ppasseig As New Point(CInt(cx), CInt(cy - H0 - DExt_12 / 2))
                'H vely
                Dim HTVeg As Single = CSng(.HTVegetal * 100)

                ' Height up to the underside of the topsoil layer: with ProfTot 2 and HTVegetal
                ' 0.1 it is 200 - 10 = 190 cm.
                Dim myprofTotal As Double = ProfTot * 100 - HTVeg
                ' A topsoil layer thicker than the total depth stops here, before anything on Me
                ' except EixPointF changes. SeccionGlobal, the cut heights and lCamadas keep their
                ' previous values.
                If myprofTotal < 0 Then
                    Exit Sub
                End If
                Dim H_TotalMax As Double = .LTotalMax
                ' Without a leading dot this reads Me.HCambioTalude, not aSecTipo's.
                Dim LCanvi_talud As Double = HCambioTalude * 100
                Dim H1Ext As Single = CSng(.H1Extra * 100)
                'Alfa: En degree:
                Dim degreeAlfa As Double = .Alfa
                'Alfa: en degree:
                Dim degreeAlfa_2 As Double = degreeAlfa / 2 - 90

                'To point1:
                Dim p1x As Single = CSng((DExt_12 / 2) * Math.Cos((degreeAlfa_2 * Math.PI / 180)))
                ' Vertical offset from the pipe centre to the ends of the two radii enclosing
                ' Alfa. Alfa 180 gives angle 0 and p1y 0. Alfa 120 gives -30°, so for a 10 cm pipe
                ' p1y = 5 * sin(-30°) = -2.5.
                Dim p1y As Single = CSng((DExt_12 / 2) * Math.Sin((degreeAlfa_2 * Math.PI / 180)))
                ' Height of those radius ends above the pipe's lowest point: 5 + (-2.5) = 2.5 cm
                ' for Alfa 120, and 5 cm for Alfa 180.
                Dim desplY24 As Single = DExt_12 / 2 + p1y

                'Primer tram talud fins canvi de talud:
                Dim LTalud1 As Single = CSng(LCanvi_talud * 1 / Pend1)
                'Segon tram talud fins canvi de talud:
                Dim LTalud2 As Single = CSng((myprofTotal - LCanvi_talud) * 1 / Pend2)
                ' Floor width is the pipe diameter plus the over-width on each side; the defaults
                ' give 10 + 2*10 = 30 cm.
                Dim LAmpleTotal As Single = DExt_12 + 2 * LSobreAmpleBaseTotal
                Dim LSobreAmpleTVeg As Single = CSng(.SobreAnchoTV * 100)

                ' Outline of the whole excavation, from the floor's left corner round to the left
                ' slope break. With the defaults the points are (-15,0), (15,0), (115,-100),
                ' (205,-190), (215,-190), (215,-200), (-215,-200), (-215,-190), (-205,-190),
                ' (-115,-100). The topsoil band is widened by SobreAnchoTV on each side.
                Dim seccGlob() As PointF = New PointF() {
                        New PointF(cx - LAmpleTotal / 2, cy),
                        New PointF(cx + LAmpleTotal / 2, cy),
                        New PointF(cx + LAmpleTotal / 2 + LTalud1, CSng(cy - LCanvi_talud)),
                        New PointF(cx + LAmpleTotal / 2 + LTalud1 + LTalud2, CSng(cy - myprofTotal)),
                        New PointF(cx + LAmpleTotal / 2 + LTalud1 + LTalud2 + LSobreAmpleTVeg, CSng(cy - myprofTotal)),
                        New PointF(cx + LAmpleTotal / 2 + LTalud1 + LTalud2 + LSobreAmpleTVeg, CSng(cy - myprofTotal - HTVeg)),
                        New PointF(cx - LAmpleTotal / 2 - LTalud1 - LTalud2 - LSobreAmpleTVeg, CSng(cy - myprofTotal - HTVeg)),
                        New PointF(cx - LAmpleTotal / 2 - LTalud1 - LTalud2 - LSobreAmpleTVeg, CSng(cy - myprofTotal)),
                        New PointF(cx - LAmpleTotal / 2 - LTalud1 - LTalud2, CSng(cy - myprofTotal)),
                        New PointF(cx - LAmpleTotal / 2 - LTalud1, CSng(cy - LCanvi_talud))
                            }
                SeccionGlobal = seccGlob

                'cota de corte de material superior: 
                Dim HCorteMat1Ex As Single = H0 + desplY24 + H1Ext
                ' Top of zone 1 is bed thickness + height of the radius ends + H1Extra; the
                ' defaults give 10 + 5 + 0 = 15 cm.
                HCorteMat1 = HCorteMat1Ex

                Dim RecobrimentoEx As Single = CSng(.Recobrimento * 100)
                ' With booH2Fija the cover is measured from the top of zone 1 (15 + 10 = 25 cm).
                ' Otherwise it is measured from the pipe crown, as bed + diameter + cover = 10 +
                ' 10 + 10 = 30 cm. With H1Extra 0.2, zone 1 reaches 35 cm, above the unfixed 30.
                ' GetHPointsMaterial then returns Nothing for zone 2, and zone 2 is left out.
                If booH2Fija Then
                    HCorteMat2 = CSng(HCorteMat1Ex + RecobrimentoEx)
                Else
                    HCorteMat2 = CSng(DExt_12 + H0 + RecobrimentoEx)
                End If

                'Camada Terreny:
                Dim pendentSupTalud As Double
                Dim lsHPoints As PointF()


                ' Local list assigned to Me.lCamadas at the end. An instance made by the copy
                ' constructor stops sharing zones with its source once this runs.
                Dim lCamadas As New List(Of cCamada)

                ' ZMin and Zmax are elevations in metres: ZBaseDanja plus the cut height in cm
                ' divided by 100. For example, 100.00 + 15/100 = 100.15 is the top of zone 1.
                Dim pto0 As Double = ZBaseDanja
                Dim pto1 As Double = pto0 + HCorteMat1Ex / 100

                ' Zone 1 runs from the floor to HCorteMat1. pendentSupTalud comes back ByRef as
                ' the slope at the band's top edge. A Nothing result means the bottom lies above
                ' the top, and the zone is skipped.
                lsHPoints = GetHPointsMaterial(0, HCorteMat1Ex, pendentSupTalud)
                If Not lsHPoints Is Nothing Then
                    Dim myCamada As New cCamada
                    With myCamada
                        .ZMin = pto0
                        .Zmax = pto1
                        .H = HCorteMat1Ex
                        .index = 1
                        .Nom = "ZONA " & .index
                        ' Zone n takes lMateriales(n - 1) from Me. An empty list gives "?", which
                        ' DibujaSeccionTipo leaves unfilled.
                        .IDMaterial = If(lMateriales.Count = 0 Or lMateriales.Count < .index - 1, "?", lMateriales.Item(.index - 1))
                        .Hpoints = lsHPoints
                        .PendentSuperiorCamada = pendentSupTalud
                        .computaV = aSecTipo.ComputaV1
                    End With

                    lCamadas.Add(myCamada)
                End If

                lsHPoints = GetHPointsMaterial(HCorteMat1Ex, HCorteMat2, pendentSupTalud)
                If Not lsHPoints Is Nothing Then
                    Dim myCamada As New cCamada
                    With myCamada
                        .ZMin = pto1
                        .Zmax = pto0 + HCorteMat2 / 100
                        .H = HCorteMat2 - HCorteMat1Ex
                        .index = 2
                        .Nom = "ZONA " & .index
                        .IDMaterial = If(lMateriales.Count = 0 Or lMateriales.Count < .index - 1, "?", lMateriales.Item(.index - 1))
                        .Hpoints = lsHPoints
                        .PendentSuperiorCamada = pendentSupTalud
                        .computaV = aSecTipo.ComputaV2
                    End With

                    lCamadas.Add(myCamada)
                End If

                ' HCorteMat3 at or below HCorteMat2, the default 0 included, gives three zones,
                ' the third reaching the topsoil underside. A higher HCorteMat3 splits that band
                ' into zone 3 up to HCorteMat3 and zone 4 above it. DibujaSeccionTipo labels with
                ' the same test.
                If HCorteMat3 <= HCorteMat2 Then
                    ' Defaults: band from 30 to 190 cm, so H = 160 and, with ZBaseDanja 100, Z
                    ' runs from 100.30 to 101.90.
                    lsHPoints = GetHPointsMaterial(HCorteMat2, myprofTotal, pendentSupTalud)
                    If Not lsHPoints Is Nothing Then
                        Dim myCamada As New cCamada
                        With myCamada
                            .ZMin = pto0 + HCorteMat2 / 100
                            .Zmax = pto0 + myprofTotal / 100
                            .H = myprofTotal - HCorteMat2
                            .index = 3
                            .Nom = "ZONA " & .index
                            .IDMaterial = If(lMateriales.Count = 0 Or lMateriales.Count < .index - 1, "?", lMateriales.Item(.index - 1))
                            .Hpoints = lsHPoints
                            .PendentSuperiorCamada = pendentSupTalud
                            .computaV = aSecTipo.ComputaV3
                        End With

                        lCamadas.Add(myCamada)
                    End If

                Else
                    lsHPoints = GetHPointsMaterial(HCorteMat2, HCorteMat3, pendentSupTalud)
                    If Not lsHPoints Is Nothing Then
                        Dim myCamada As New cCamada
                        With myCamada
                            .ZMin = pto0 + HCorteMat2 / 100
                            .Zmax = pto0 + HCorteMat3 / 100
                            .H = HCorteMat3 - HCorteMat2
                            .index = 3
                            .Nom = "ZONA " & .index
                            .IDMaterial = If(lMateriales.Count = 0 Or lMateriales.Count < .index - 1, "?", lMateriales.Item(.index - 1))
                            .Hpoints = lsHPoints
                            .PendentSuperiorCamada = pendentSupTalud
                            .computaV = aSecTipo.ComputaV3
                        End With

                        lCamadas.Add(myCamada)
                    End If

                    lsHPoints = GetHPointsMaterial(HCorteMat3, myprofTotal, pendentSupTalud)
                    If Not lsHPoints Is Nothing Then
                        Dim myCamada2 As New cCamada
                        With myCamada2
                            .ZMin = pto0 + HCorteMat3 / 100
                            .Zmax = pto0 + myprofTotal / 100
                            .H = myprofTotal - HCorteMat3
                            .index = 4
                            .Nom = "ZONA " & .index
                            .IDMaterial = If(lMateriales.Count = 0 Or lMateriales.Count < .index - 1, "?", lMateriales.Item(.index - 1))
                            .Hpoints = lsHPoints
                            .PendentSuperiorCamada = pendentSupTalud
                            ' Zone 4 takes ComputaV3, as zone 3 does.
                            .computaV = aSecTipo.ComputaV3
                        End With

                        lCamadas.Add(myCamada2)
                    End If
                End If
                Me.lCamadas = lCamadas

            End With
        Catch ex As Exception
            ' The exception is shown and not rethrown. Fields assigned before it keep their new
            ' values.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Width of the excavation at H cm above the floor: floor width plus the horizontal run of both
    ''' side slopes. It uses PendTalud1 up to HCambioTalude and PendTalud2 above it. With the
    ''' defaults and H = 150: 30 + 2 * (100/1 + 50/1) = 330 cm. It reads only Me's fields.
    ''' </summary>
    Private Function CalculaLBase(H As Double) As Double
        Dim cx = 0.0F
        Dim cy = 0.0F
        EixPointF.X = cx : EixPointF.Y = cy
        'Diàmetre exterior en mig cm
        Dim DExt_12 As Single = CSng(DExt_mm / 10)
        'Sobre Ample base total (L)
        Dim LSobreAmpleBaseTotal As Single = CSng(SobreAnchoBase * 100)
        'Pendent 1 
        Dim Pend1 As Single = CSng(PendTalud1)
        'Pendent 2
        Dim Pend2 As Single = CSng(PendTalud2)

        'Primer tram talud fins canvi de talud:
        Dim LCtHCanviPendT As Single = CSng(HCambioTalude * 100)
        Dim LTalud1 As Single = 0
        'Segon tram talud fins canvi de talud:
        Dim LTalud2 As Single = 0

        If H <= LCtHCanviPendT Then
            LTalud1 = CSng(H * 1 / Pend1)
        Else
            If H > LCtHCanviPendT Then
                LTalud1 = CSng(LCtHCanviPendT * 1 / Pend1)
                LTalud2 = CSng((H - LCtHCanviPendT) * 1 / Pend2)

            End If
        End If
        Dim LBase As Double = DExt_12 + 2 * LSobreAmpleBaseTotal + 2 * (LTalud1 + LTalud2)
        Return LBase
    End Function

    ''' <summary>
    ''' Polygon of the band between heights Hc1 and Hc2 (cm above the floor). The bottom edge is the
    ''' excavation width at Hc1 from CalculaLBase, and the sides follow the slopes up to Hc2. The
    ''' slope change adds a vertex on each side when it falls inside the band.
    ''' PendientesuperiorTalud receives the slope at the band's top.
    ''' </summary>
    Public Function GetHPointsMaterial(Hc1 As Double, Hc2 As Double, ByRef PendientesuperiorTalud As Double) As PointF()


        Dim LBase As Single = CSng(CalculaLBase(Hc1))
        'H1: 
        Dim LCtHCanviPendT As Single = CSng(HCambioTalude * 100)
        'Pendent 1 
        Dim Pend1 As Single = CSng(PendTalud1)
        'Pendent 2
        Dim Pend2 As Single = CSng(PendTalud2)
        'Punt de pas del ser eix:
        Dim px = 0.0F
        Dim py = 0.0F
        Dim HPoints As PointF()
        ' Every Hc1 <= Hc2 falls into one of the three cases below. The result is Nothing, with
        ' PendientesuperiorTalud untouched, only when Hc1 > Hc2; equal heights give a flat
        ' polygon.
        If Hc1 <= Hc2 Then
            If Hc2 <= LCtHCanviPendT Then 'ZonaOk ja que el fet de que ja sigui de canvi en un material fa que canviit el talud si fos necessari.
                'Tot l'tram te el mateix talud, de color groc, o blau.
                'No canvia el Talud fins en l'altre material de sota que es fonamental

                Dim LT1 As Single = CSng((Hc2 - Hc1) * 1 / Pend1)
                ' Band wholly below the slope change. Defaults with Hc1 0 and Hc2 15: LBase 30,
                ' LT1 15, giving (-15,0), (15,0), (30,-15), (-30,-15).
                HPoints = New PointF() {
                            New PointF(px - LBase / 2, CSng(py - Hc1)),
                            New PointF(px + LBase / 2, CSng(py - Hc1)),
                            New PointF(px + LBase / 2 + LT1, CSng(py - Hc2)),
                            New PointF(px - LBase / 2 - LT1, CSng(py - Hc2))
                                    }
                PendientesuperiorTalud = Pend1

            Else
                If Hc1 < LCtHCanviPendT And Hc2 > LCtHCanviPendT Then
                    ' Band crossing the slope change. Defaults with Hc1 30 and Hc2 190: LBase 90,
                    ' LT1 70, LT2 90, giving (-45,-30), (45,-30), (115,-100), (205,-190),
                    ' (-205,-190), (-115,-100). Its top edge meets SeccionGlobal at the topsoil
                    ' underside.
                    Dim LT1 As Single = CSng((LCtHCanviPendT - Hc1) * 1 / Pend1)
                    Dim LT2 As Single = CSng((Hc2 - LCtHCanviPendT) * 1 / Pend2)
                    'Punt1 talud 1
                    HPoints = New PointF() {
                            New PointF(px - LBase / 2, CSng(py - Hc1)),
                            New PointF(px + LBase / 2, CSng(py - Hc1)),
                            New PointF(px + LBase / 2 + LT1, py - LCtHCanviPendT),
                            New PointF(px + LBase / 2 + LT1 + LT2, CSng(py - Hc2)),
                            New PointF(px - LBase / 2 - LT1 - LT2, CSng(py - Hc2)),
                            New PointF(px - LBase / 2 - LT1, py - LCtHCanviPendT)
                                    }
                    LBase = CSng((px - LBase / 2 - LT1 - LT2)) * 2
                    PendientesuperiorTalud = Pend2

                Else
                    If Hc1 >= LCtHCanviPendT Then
                        ' Band wholly above the slope change. Defaults with Hc1 120 and Hc2 190:
                        ' LBase = 30 + 2*(100 + 20) = 270, LT2 70, giving (-135,-120), (135,-120),
                        ' (205,-190), (-205,-190).
                        Dim LT2 As Single = CSng((Hc2 - Hc1) * 1 / Pend2)
                        'Tot l'tram te el mateix talud
                        HPoints = New PointF() {
                                New PointF(px - LBase / 2, CSng(py - Hc1)),
                                New PointF(px + LBase / 2, CSng(py - Hc1)),
                                New PointF(px + LBase / 2 + LT2, CSng(py - Hc2)),
                                New PointF(px - LBase / 2 - LT2, CSng(py - Hc2))
                                            }
                        LBase = CSng((px - LBase / 2 - LT2)) * 2
                        PendientesuperiorTalud = Pend2
                    End If

                End If
            End If
        End If
        Return HPoints
    End Function

    ''' <summary>
    ''' Draws the state left by CalcularSecTipo at one pixel per centimetre. The order is title,
    ''' ground outline, zones, pipe, axes, then zone boundary lines and labels, so later items paint
    ''' over earlier ones. Anything beyond the bitmap's edges is clipped.
    ''' </summary>
    Public Sub DibujaSeccionTipo(aPictureBox As PictureBox, Optional bPerfilTerrenoReal As Boolean = False, Optional sTitulo As String = "")
        ' Ground hatch, used for SeccionGlobal and for any zone named TV.
        Dim myHatchBrushCamadaTerra As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent40, Color.DarkGray, Color.White)
        Dim lHachBrush As New List(Of Drawing2D.HatchBrush)
        Dim myHatchBrush2 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent90, Color.DarkGray, Color.White)
        Dim myHatchBrush3 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent70, Color.DarkGray, Color.White)
        Dim myHatchBrush4 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent50, Color.DarkGray, Color.White)
        Dim myHatchBrush5 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.ZigZag, Color.DarkGray, Color.White)
        Dim myHatchBrush6 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Cross, Color.DarkGray, Color.White)
        Dim myHatchBrush7 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.DiagonalCross, Color.DarkGray, Color.White)
        Dim myHatchBrush8 As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.DiagonalBrick, Color.DarkGray, Color.White)

        ' A list position equals a material number: "0" gives Percent90, through "6", which gives
        ' DiagonalBrick.
        lHachBrush.Add(myHatchBrush2)
        lHachBrush.Add(myHatchBrush3)
        lHachBrush.Add(myHatchBrush4)
        lHachBrush.Add(myHatchBrush5)
        lHachBrush.Add(myHatchBrush6)
        lHachBrush.Add(myHatchBrush7)
        lHachBrush.Add(myHatchBrush8)

        Dim myHatchBrushAux As Drawing2D.HatchBrush


        ' The section is drawn into a new image of the PictureBox, which keeps it through every
        ' repaint of the box (under Mono a click on the form or a list dropped over it repaints it).
        aPictureBox.Image = New Bitmap(aPictureBox.Width, aPictureBox.Height)
        Dim e As Graphics = Graphics.FromImage(aPictureBox.Image)
        e.Clear(aPictureBox.BackColor)

        '"Create solid brushes."
        Dim blueBrush As New SolidBrush(Color.Blue)
        Dim blackBrush As New SolidBrush(Color.Black)
        Dim redBrush As New SolidBrush(Color.Red)
        Dim graybrush As New SolidBrush(Color.WhiteSmoke)

        '"Create an ellipse path."
        Dim circlePath As Pen = New Pen(Color.Black, 1)

        Dim points As PointF() = SeccionGlobal
        ' Origin at mid-width and 90% down the box: a 600 x 400 box puts the floor centre at (300,
        ' 360).
        Dim dbHPicBox As Double = aPictureBox.Width / 2
        Dim dbVPicBox As Double = aPictureBox.Height - (aPictureBox.Height * 0.1)


        'ombre de texte ZONA
        Dim deplsTxt As Single = 130

        Dim cx As Single = CSng(dbHPicBox)
        Dim cy As Single = CSng(dbVPicBox)


        'Barra comentari de les dades de pantalla:
        Dim fTitulo As Font
        Dim bTitulo As Object
        If sTitulo <> "" Then
            fTitulo = New Font("Arial", 13, FontStyle.Bold)
            bTitulo = New SolidBrush(Color.Black)
            e.DrawString(sTitulo, fTitulo, bTitulo, 5, 5)
        End If

        If Not points Is Nothing Then
            ' Shifted copy, so SeccionGlobal stays in section coordinates for the next draw.
            points = OffsetPointsF(points, dbHPicBox, dbVPicBox)
            e.FillPolygon(myHatchBrushCamadaTerra, points)
            e.DrawPolygon(Pens.Black, points)
        End If
        'Color camada sobre plataforma
        For i = 0 To lCamadas.FindAll(Function(w) w.index <> 0).Count - 1

            'Si col el màxim de materials
            Dim myCamada As cCamada = lCamadas.Item(i)
            ' Zones are taken by position up to the count of those whose index is not 0.
            ' CalcularSecTipo only makes indexes 1 to 4, so every zone it built is drawn. Zones
            ' whose material is "?" or that have no polygon are skipped.
            If Not myCamada.IDMaterial = "?" Then
                If Not myCamada.Hpoints Is Nothing Then
                    ' IDMaterial must read as a number. Up to 6 picks the matching grey brush, and
                    ' a larger value is cast to a HatchStyle drawn black on white. Text that is
                    ' not numeric throws here, and this method has no handler.
                    If CDbl(myCamada.IDMaterial) <= lHachBrush.Count - 1 Then
                        ' Option Compare Text makes this test case-insensitive.
                        If myCamada.Nom = "TV" Then
                            myHatchBrushAux = myHatchBrushCamadaTerra
                        Else
                            myHatchBrushAux = lHachBrush.Item(CInt(myCamada.IDMaterial))
                        End If


                    Else
                        myHatchBrushAux = New Drawing2D.HatchBrush(CType(CInt(myCamada.IDMaterial), Drawing2D.HatchStyle), Color.Black, Color.White)
                    End If


                    points = OffsetPointsF(myCamada.Hpoints, dbHPicBox, dbVPicBox)
                    e.FillPolygon(myHatchBrushAux, points)
                    e.DrawPolygon(Pens.Black, points)
                End If
            End If
        Next


        'Print the polygon to the screen.
        Dim dexterior_12 As Single = CSng(Me.DExt_mm / 10)
        Dim BaseCama_12 As Single = CSng(Me.BaseCama * 100)

        Dim pCityInic As Point
        ' Pipe centre: bed + radius above the floor, (cx, cy - 15) with the defaults.
        pCityInic = New Point(CInt(cx), CInt(cy - BaseCama_12 - dexterior_12 / 2))

        Dim degreeAlfa As Double = Me.Alfa
        Dim degreeAlfa_2 As Double = degreeAlfa / 2 - 90

        Dim p1x As Single = CSng((dexterior_12 / 2) * Math.Cos((degreeAlfa_2 * Math.PI / 180)))
        Dim p1y As Single = CSng((dexterior_12 / 2) * Math.Sin((degreeAlfa_2 * Math.PI / 180)))

        ' Black disc, then a whitesmoke disc 3 px smaller at the same top-left corner, which
        ' leaves a black crescent at right and bottom; then the outline. The pipe's bottom sits
        ' BaseCama_12 above the floor line.
        e.FillEllipse(blackBrush, cx - dexterior_12 / 2, cy - BaseCama_12 - dexterior_12, dexterior_12, dexterior_12)
        e.FillEllipse(graybrush, cx - dexterior_12 / 2, cy - BaseCama_12 - dexterior_12, dexterior_12 - 3, dexterior_12 - 3)
        e.DrawEllipse(circlePath, cx - dexterior_12 / 2, cy - BaseCama_12 - dexterior_12, dexterior_12, dexterior_12)

        ' Two radii from the centre, p1x across and p1y down on screen, enclosing Alfa below the
        ' centre; Alfa 180 draws one horizontal diameter.
        e.DrawLine(Pens.Black, CSng(pCityInic.X), CSng(pCityInic.Y), pCityInic.X + p1x, CSng(pCityInic.Y - p1y))
        e.DrawLine(Pens.Black, CSng(pCityInic.X), CSng(pCityInic.Y), pCityInic.X - p1x, CSng(pCityInic.Y - p1y))

        Dim DH_BOX As Single = CSng(cx * 2)
        Dim DH_BOXinicial As Single = CSng(aPictureBox.Width * 0.8)

        'Dibuix ADF:
        Dim f As Object = New Font("Arial", 7)
        Dim blackBrushText As Object = New SolidBrush(Color.Black)

        'DIBUIX LINIA HORITZONTAL
        Dim DH_Offset1 As Single = 40
        ' Horizontal axis along the floor, inset 40 px from each side of the box.
        e.DrawLine(Pens.Black, cx - DH_BOX / 2 + DH_Offset1, cy, cx + DH_BOX / 2 - DH_Offset1, cy)

        'Escala horizontal de draw:
        Dim pini As Single = 0 + DH_Offset1

        Dim pFi As Single = (2 * cx) - DH_Offset1
        'Increment de decameters
        Dim incr As Single = 20

        ' Ticks every 20 px, labelled with the distance from the axis in cm; with cx 300 the first
        ' tick, at 40, reads -260.
        For i As Single = pini To pFi Step incr
            'we drawn 4 1M separated
            e.DrawLine(Pens.Black, i, cy - 2, i, cy + 2)
            e.DrawString(CStr(i - cx), f, blackBrushText, i - 3, cy)
        Next


        Dim pIniV As Single = 0 + DH_Offset1 'direcció de les X positives cap amunt 
        Dim incrV As Single = 20

        ' Vertical axis from the floor up to y = 40. Its ticks run upward every 20 px from the
        ' floor, labelled with the height in cm: 0, 20, 40 and so on.
        e.DrawLine(Pens.Black, cx, cy, cx, pIniV)

        Dim pIniVinv As Single = Int(cy)
        Dim pFiInv As Single = pIniV
        For i As Single = pIniVinv To pFiInv Step -incrV
            'we drawn 4 1M separated
            e.DrawLine(Pens.Black, cx - 2, i, cx + 2, i)
            e.DrawString(CStr(-(i - Int(cy))), f, blackBrushText, CSng(cx + 2), i)
        Next

        'DIBUIX LINIA VERTICAL
        'alçada de dibuix maxima:
        Dim HMaxim As Single = CSng(Me.LTotalMax * 100)

        ' Red verticals at ±LTotalMax*50 px: ±250 with the defaults.
        Dim LineaTot1 As Single = HMaxim

        'linia zero
        e.DrawLine(Pens.Red, CSng(cx + LineaTot1 / 2), CSng(cy), CSng(cx + LineaTot1 / 2), CSng(pIniV))
        'Linia( HMaxim)
        e.DrawLine(Pens.Red, CSng(cx - LineaTot1 / 2), CSng(cy), CSng(cx - LineaTot1 / 2), CSng(pIniV))
        'PAS3 : Quines zonas i alçades:
        Dim H1 As Single = CSng(Me.HCorteMat1)
        Dim H2 As Single = CSng(Me.HCorteMat2)
        Dim H3 As Single = CSng(Me.HCorteMat3)


        'PAS4: es pinten les zones (dibuix):

        'ZonaGreen
        If Me.HCorteMat1 = 0 Then
            ' HCorteMat1 stays 0 until CalcularSecTipo gets past its depth check, so in that case
            ' drawing stops after the axes.
            Exit Sub
        End If
        ' Zone 1 boundary, with its name at mid-height 130 px right of the axis and its height in
        ' cm at the right red line.
        e.DrawLine(Pens.Red, cx - LineaTot1 / 2, cy - H1, cx + LineaTot1 / 2, cy - H1)
        e.DrawString("ZONA 1", f, blackBrushText, CSng(cx + deplsTxt), CSng(cy - H1 / 2))
        e.DrawString(CStr(Math.Round(H1, 0)) + " cm)", f, blackBrushText, CSng(cx + LineaTot1 / 2), CSng(cy - H1))

        'ZonaBlue
        e.DrawLine(Pens.Red, CSng(cx - LineaTot1 / 2), CSng(cy - H2), CSng(cx + LineaTot1 / 2), CSng(cy - H2))
        e.DrawString("ZONA 2 ", f, blackBrushText, CSng(cx + deplsTxt), CSng(cy - H1 - (H2 - H1) / 2))
        e.DrawString(CStr(Math.Round(H2, 0)) + " cm)", f, blackBrushText, CSng(cx + LineaTot1 / 2), CSng(cy - H2))

        ' Same HCorteMat3 > HCorteMat2 test as CalcularSecTipo, so the labels match the three or
        ' four zones built.
        If H3 > H2 Then
            'ZonaRed
            e.DrawLine(Pens.Red, CSng(cx - LineaTot1 / 2), CSng(cy - H3), CSng(cx + LineaTot1 / 2), CSng(cy - H3))
            e.DrawString("ZONA 3", f, blackBrushText, CSng(cx + deplsTxt), CSng(cy - H2 - (H3 - H2) / 2))
            e.DrawString(CStr(Math.Round(H3, 0)) + " cm)", f, blackBrushText, CSng(cx + LineaTot1 / 2), CSng(cy - H3))
        End If


        'VegetalZone
        Dim LAmpl3 As Single = CSng(ProfTotal * 100)
        Dim LAmpl4 As Single = CSng(LAmpl3 - HTVegetal * 100)
        e.DrawLine(Pens.Red, CSng(cx - LineaTot1 / 2), CSng(cy - LAmpl3), CSng(cx + LineaTot1 / 2), CSng(cy - LAmpl3))
        e.DrawString("Terra Vegetal", f, blackBrushText, CSng(cx - deplsTxt), CSng(cy - LAmpl3 - 20))
        e.DrawString(CStr(Math.Round(LAmpl3, 0)) + " cm)", f, blackBrushText, CSng(cx + LineaTot1 / 2), CSng(cy - LAmpl3 - 10))

        'Nom zona 4
        e.DrawLine(Pens.Red, CSng(cx - LineaTot1 / 2), CSng(cy - LAmpl4), CSng(cx + LineaTot1 / 2), CSng(cy - LAmpl4))
        If H3 > H2 Then
            ' Zone 4 label centred between HCorteMat3 and the topsoil underside.
            e.DrawString("  ZONA 4", f, blackBrushText, CSng(cx + deplsTxt), CSng(cy - LAmpl4 + (LAmpl4 - H3) / 2))
            e.DrawString(CStr(Math.Round(LAmpl4, 0)) + " cm)", f, blackBrushText, CSng(cx + LineaTot1 / 2), CSng(cy - LAmpl3))
        Else
            e.DrawString(" ZONA 3", f, blackBrushText, CSng(cx + deplsTxt), CSng(cy - LAmpl3 + (LAmpl4 - H2) / 2))
            e.DrawString(CStr(Math.Round(LAmpl4, 0)) + " cm)", f, blackBrushText, CSng(cx + LineaTot1 / 2), CSng(cy - LAmpl4))
        End If

    End Sub

    ''' <summary>
    ''' Draws one polygon at the same origin as DibujaSeccionTipo; OffsetPointsF shifts a copy, so
    ''' the caller's HPoints stay as they were.
    ''' </summary>
    Public Sub DibujaCamada(HPoints() As PointF, aPictureBox As PictureBox)

        ' Unlike DibujaSeccionTipo, this draws on the control surface through CreateGraphics
        ' rather than into its Image, so the next repaint of the box paints over it.
        Dim e As Graphics = aPictureBox.CreateGraphics()

        '"Create solid brushes."
        Dim blueBrush As New SolidBrush(Color.Blue)
        Dim blackBrush As New SolidBrush(Color.Black)
        Dim redBrush As New SolidBrush(Color.Red)
        Dim graybrush As New SolidBrush(Color.WhiteSmoke)

        '"Create an ellipse path."
        Dim circlePath As Pen = New Pen(Color.Black, 1)

        Dim dbHPicBox As Double = aPictureBox.Width / 2
        Dim dbVPicBox As Double = aPictureBox.Height - (aPictureBox.Height * 0.1)

        Dim cx = CSng(dbHPicBox)
        Dim cy = CSng(dbVPicBox)


        ' A light Percent10 hatch with a blue outline, distinct from the grey zone hatches.
        Dim myHatchBrush As New Drawing2D.HatchBrush(Drawing2D.HatchStyle.Percent10, Color.Black, Color.White)


        HPoints = OffsetPointsF(HPoints, dbHPicBox, dbVPicBox)
        e.FillPolygon(myHatchBrush, HPoints)
        e.DrawPolygon(Pens.Blue, HPoints)

    End Sub

    ''' <summary>
    ''' Returns a copy of HPoints with every point shifted by the offsets; the caller's array is
    ''' left as it was, so drawing again does not move the section.
    ''' </summary>
    Private Function OffsetPointsF(HPoints() As PointF, offSetX As Double, offsetY As Double) As PointF()
        ' Array Clone is shallow, but PointF is a structure, so the copied points are independent
        ' values. A Nothing argument throws here, so callers check for Nothing first, as
        ' DibujaSeccionTipo does.
        HPoints = CType(HPoints.Clone(), PointF())
        For j As Integer = 0 To UBound(HPoints)
            Dim np As PointF = HPoints(j)
            np.X = CSng(np.X + offSetX)
            np.Y = CSng(np.Y + offsetY)
            HPoints(j) = np
        Next

        Return HPoints
    End Function



    ''' <summary>
    ''' Rewrites the table from l: it deletes every row, then inserts one row per section, all
    ''' between StartTransaction and CommitTransaction. An exception calls AbortTransaction instead
    ''' and is shown in a message box. HCorteMat1 and HCorteMat2 are not written; CalcularSecTipo
    ''' derives them.
    ''' </summary>
    Public Sub Guardar(l As List(Of cTab_SeccionesTipo))
        Dim oup_cursor As ICursor
        Dim row_buffer As IRowBuffer
        Dim table As ITable
        Try
            With ModVar.g_oGlobalsArcGis
                .oTransaction.StartTransaction()
                ' The table is emptied before the insert cursor opens, so l becomes its full
                ' contents; an empty l leaves no rows.
                .oWorkspace.ExecuteSQL("Delete * from Tab_SeccionesTipo")
                table = .GetTableFromGeoDataBase(ModVar.g_oGlobals.sGeoPath, "Tab_SeccionesTipo")
                ' Insert(True) opens a buffered insert cursor, which is released after the commit.
                oup_cursor = table.Insert(True)

                For Each ct As cTab_SeccionesTipo In l
                    row_buffer = table.CreateRowBuffer
                    row_buffer.Value(row_buffer.Fields.FindField("ID")) = ct.ID
                    row_buffer.Value(row_buffer.Fields.FindField("Nom")) = ct.Nom
                    row_buffer.Value(row_buffer.Fields.FindField("BaseCama")) = ct.BaseCama
                    row_buffer.Value(row_buffer.Fields.FindField("Alfa")) = ct.Alfa
                    row_buffer.Value(row_buffer.Fields.FindField("PendTalud1")) = ct.PendTalud1
                    row_buffer.Value(row_buffer.Fields.FindField("PendTalud2")) = ct.PendTalud2
                    row_buffer.Value(row_buffer.Fields.FindField("Recobrimento")) = ct.Recobrimento
                    row_buffer.Value(row_buffer.Fields.FindField("HCambioTalude")) = ct.HCambioTalude
                    row_buffer.Value(row_buffer.Fields.FindField("HTVegetal")) = ct.HTVegetal
                    row_buffer.Value(row_buffer.Fields.FindField("SobreAnchoBase")) = ct.SobreAnchoBase
                    row_buffer.Value(row_buffer.Fields.FindField("SobreAnchoTV")) = ct.SobreAnchoTV
                    row_buffer.Value(row_buffer.Fields.FindField("LTotalMax")) = ct.LTotalMax
                    row_buffer.Value(row_buffer.Fields.FindField("H1Extra")) = ct.H1Extra
                    row_buffer.Value(row_buffer.Fields.FindField("H3Corte")) = ct.HCorteMat3

                    ' Stored as 1 or 0; GetListOfSeccionesTipo treats only 1 as True.
                    If ct.booH2Fija Then
                        row_buffer.Value(row_buffer.Fields.FindField("H2Fija")) = 1
                    Else
                        row_buffer.Value(row_buffer.Fields.FindField("H2Fija")) = 0
                    End If
                    ' Each section needs at least four materials, or the indexer throws and the
                    ' transaction is aborted; GetListOfSeccionesTipo always loads four.
                    row_buffer.Value(row_buffer.Fields.FindField("Mat1")) = ct.lMateriales(0)
                    row_buffer.Value(row_buffer.Fields.FindField("Mat2")) = ct.lMateriales(1)
                    row_buffer.Value(row_buffer.Fields.FindField("Mat3")) = ct.lMateriales(2)
                    row_buffer.Value(row_buffer.Fields.FindField("Mat4")) = ct.lMateriales(3)
                    row_buffer.Value(row_buffer.Fields.FindField("DExtmm")) = ct.DExt_mm
                    row_buffer.Value(row_buffer.Fields.FindField("HTotal")) = ct.ProfTotal
                    row_buffer.Value(row_buffer.Fields.FindField("ComputaV0")) = ct.ComputaV0
                    row_buffer.Value(row_buffer.Fields.FindField("ComputaV1")) = ct.ComputaV1
                    row_buffer.Value(row_buffer.Fields.FindField("ComputaV2")) = ct.ComputaV2
                    row_buffer.Value(row_buffer.Fields.FindField("ComputaV3")) = ct.ComputaV3

                    oup_cursor.InsertRow(row_buffer)


                Next
                .oTransaction.CommitTransaction()
                If System.Runtime.InteropServices.Marshal.IsComObject(oup_cursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oup_cursor)
            End With
        Catch ex As Exception
            ModVar.g_oGlobalsArcGis.oTransaction.AbortTransaction()
            If Not oup_cursor Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(oup_cursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oup_cursor)
            End If
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Keys the name-ordered list by ID; Dictionary.Add throws ArgumentException if two rows share
    ''' an ID.
    ''' </summary>
    Public Function GetDicofSeccionesTipo() As Dictionary(Of Integer, cTab_SeccionesTipo)
        Dim lSeccionesTipo = GetListOfSeccionesTipo(True)
        Dim dicoResult As New Dictionary(Of Integer, cTab_SeccionesTipo)

        For Each ct As cTab_SeccionesTipo In lSeccionesTipo
            dicoResult.Add(ct.ID, ct)
        Next

        Return dicoResult
    End Function


    ''' <summary>
    ''' Reads every row of Tab_SeccionesTipo into a new instance. A null column leaves that field's
    ''' initializer default, such as BaseCama 0.1 or Alfa 180, and a null material becomes "0", so
    ''' each section gets exactly four materials. OrderByNom sorts by Nom, otherwise by ID. On any
    ''' error the cursor is released, a message is shown and Nothing is returned.
    ''' </summary>
    Public Function GetListOfSeccionesTipo(Optional OrderByNom As Boolean = True) As List(Of cTab_SeccionesTipo)

        Dim myList As New List(Of cTab_SeccionesTipo)
        Dim pFeatureCursorTramo As ICursor = Nothing
        Try
            pFeatureCursorTramo = ModVar.g_oGlobalsArcGis.getTabCursorFromGeodatabase2(ModVar.g_oGlobals.sGeoPath, "Tab_SeccionesTipo", "", "")

            Dim pFeatureTramo As IRow = pFeatureCursorTramo.NextRow
            myList.Clear()
            While Not pFeatureTramo Is Nothing

                Dim st As New cTab_SeccionesTipo

                ' The null test compares the value's type name; under Option Compare Text the
                ' comparison ignores case.
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ID")).GetType.ToString = "System.DBNull" Then
                    st.ID = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ID"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Nom")).GetType.ToString = "System.DBNull" Then
                    st.Nom = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Nom"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("DExtmm")).GetType.ToString = "System.DBNull" Then
                    st.DExt_mm = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("DExtmm"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("HTotal")).GetType.ToString = "System.DBNull" Then
                    st.ProfTotal = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("HTotal"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("BaseCama")).GetType.ToString = "System.DBNull" Then
                    st.BaseCama = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("BaseCama"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Alfa")).GetType.ToString = "System.DBNull" Then
                    st.Alfa = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Alfa"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("PendTalud1")).GetType.ToString = "System.DBNull" Then
                    st.PendTalud1 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("PendTalud1"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("PendTalud2")).GetType.ToString = "System.DBNull" Then
                    st.PendTalud2 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("PendTalud2"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Recobrimento")).GetType.ToString = "System.DBNull" Then
                    st.Recobrimento = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Recobrimento"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("HCambioTalude")).GetType.ToString = "System.DBNull" Then
                    st.HCambioTalude = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("HCambioTalude"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("HTVegetal")).GetType.ToString = "System.DBNull" Then
                    st.HTVegetal = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("HTVegetal"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("SobreAnchoTV")).GetType.ToString = "System.DBNull" Then
                    st.SobreAnchoTV = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("SobreAnchoTV"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("SobreAnchoBase")).GetType.ToString = "System.DBNull" Then
                    st.SobreAnchoBase = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("SobreAnchoBase"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("LTotalMax")).GetType.ToString = "System.DBNull" Then
                    st.LTotalMax = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("LTotalMax"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("H1Extra")).GetType.ToString = "System.DBNull" Then
                    st.H1Extra = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("H1Extra"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("H2Fija")).GetType.ToString = "System.DBNull" Then
                    ' H2Fija equal to 1 gives True; any other value gives False.
                    st.booH2Fija = (pFeatureTramo.Value(pFeatureTramo.Fields.FindField("H2Fija")) = 1)
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("H3Corte")).GetType.ToString = "System.DBNull" Then
                    st.HCorteMat3 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("H3Corte"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV0")).GetType.ToString = "System.DBNull" Then
                    st.ComputaV0 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV0"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV1")).GetType.ToString = "System.DBNull" Then
                    st.ComputaV1 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV1"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV2")).GetType.ToString = "System.DBNull" Then
                    st.ComputaV2 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV2"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV3")).GetType.ToString = "System.DBNull" Then
                    st.ComputaV3 = pFeatureTramo.Value(pFeatureTramo.Fields.FindField("ComputaV3"))
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat1")).GetType.ToString = "System.DBNull" Then
                    st.lMateriales.Add(pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat1")))
                Else
                    st.lMateriales.Add("0")
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat2")).GetType.ToString = "System.DBNull" Then
                    st.lMateriales.Add(pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat2")))
                Else
                    st.lMateriales.Add("0")
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat3")).GetType.ToString = "System.DBNull" Then
                    st.lMateriales.Add(pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat3")))
                Else
                    st.lMateriales.Add("0")
                End If
                If Not pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat4")).GetType.ToString = "System.DBNull" Then
                    st.lMateriales.Add(pFeatureTramo.Value(pFeatureTramo.Fields.FindField("Mat4")))
                Else
                    st.lMateriales.Add("0")
                End If
                ' The next row is fetched before st is added; the loop ends when NextRow returns
                ' Nothing.
                pFeatureTramo = pFeatureCursorTramo.NextRow

                myList.Add(st)
            End While

            ' Releases the COM cursor now instead of waiting for garbage collection.
            If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursorTramo) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursorTramo)

            If OrderByNom Then
                ' OrderBy is stable and uses the default string comparer, not Option Compare Text.
                myList = myList.OrderBy(Function(x) x.Nom).ToList
            Else
                myList = myList.OrderBy(Function(x) x.ID).ToList
            End If
        Catch ex As Exception
            If pFeatureCursorTramo IsNot Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pFeatureCursorTramo) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFeatureCursorTramo)
            End If
            myList = Nothing
            MessageBox.Show("Could not recover the Tab_SeccionesTipo list: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try

        Return myList
    End Function




End Class
