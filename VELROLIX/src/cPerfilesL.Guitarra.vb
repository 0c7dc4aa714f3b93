' Writes the table of bands drawn under a pipe's longitudinal profile into the Perfiles_lin
' feature class, one band under another: "Tuberia", "Caudal (l/s)", "Pendiente (%) / Radio (m)",
' "Cota Terreno (m)", "Cota Base Zanja (m)", "Altura Escavación (m)" and "Recubrimiento (m)". The
' first three bands come from the segments returned by the DividePoligonales helpers, each drawn
' as a labelled rectangle plus a baseline. The last four are sampled every dL units of X, with one
' vertical tick per sample whose label is computed from the terrain series and the pipe vertices
' in lTuberiaAV. Each band lowers the shared dYGuitarra by its own height, and all rows go through
' one buffered insert cursor that is flushed and released only after the last band. Option Compare
' Text makes string comparisons in this file case-insensitive.
Option Compare Text

#Region "Imports"

Imports Microsoft.Office.Interop
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports System.Windows.Forms.DataVisualization.Charting

#End Region

Partial Public Class cPerfilesL



#Region "Dibuja Guitarra"
    ''' <summary>
    ''' lSeriePerfil is the terrain series: its pkIn values feed the ground samples, and its last
    ''' vertex ends every sampled band. nHoja selects the sheet, which shifts X by MargenHojas for
    ''' each sheet after the first. OffsetXPK turns a plot X back into a chainage for sampling.
    ''' PlotOrigenXAxis and PlotFinXAxis bound the sampled bands and their boundary lines,
    ''' PlotOrigenZAxis anchors the top of the table, and dL is the sampling step.
    ''' </summary>
    Private Sub DibujaGuitarra(ByRef lSeriePerfil As List(Of cArcosVertices), ByVal MinYAxisValue As Double, ByVal nHoja As Integer, ByVal OffsetXPK As Integer, ByVal PlotOrigenXAxis As Double, ByVal PlotOrigenZAxis As Double, ByVal PlotFinZAxis As Double, ByVal PlotFinXAxis As Double, ByVal frompk As Double, ByVal topk As Double, Optional ByVal dL As Integer = 20)
        ' Member values are copied into locals once and written into every feature row below.
        Dim RamalID As String = Me.RamalID
        Dim sRed As String = Me.Red
        Dim NomRamal As String = Me.NomRamal
        Dim OffsetYZFactor As Double = Me.OffsetYZFactor

        '----------------------------------------------------
        'Dibuja rectangulo Material
        Dim dYGuitarra As Double = PlotOrigenZAxis - dGapGuitarraEjeX
        Dim dAlturaRect As Double

        Dim MAT_FCProj As New cTab_SeccionesTipo
        Dim lTipo As New Dictionary(Of Integer, cTab_SeccionesTipo)
        ' Section types keyed by section id, used per tick in the trench base and excavation bands
        ' to read BaseCama. The empty dictionary created just above is replaced by this one.
        lTipo = MAT_FCProj.GetDicofSeccionesTipo

        ' Set once a sampled band has moved its last tick onto the end of the profile, so that the
        ' next pass stops the loop. It is reset before each sampled band.
        Dim AlcalzoDictAlRamal As Boolean = False
        Dim oPolygon As IPolyline

        Try
            ' Every feature of the table goes into this one feature class. A failure to open it,
            ' or to open the cursor below, ends in the Catch message box with nothing drawn.
            Dim fGDB As IFeatureClass = oGAM.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_lin", True)

            ' The insert cursor is opened with buffering, so rows accumulate until the Flush near
            ' the end. All bands share this one cursor.
            Dim fCursor As IFeatureCursor = fGDB.Insert(True)


            'Asignar el eje Pk al arco
            InformaoAV_oArco_Prop(lSeriePerfil)
            ' Only the pkIn values of a segment's first two vertices set the rectangle's X extent,
            ' and the first vertex's arc supplies the material label.
            Dim ListaArcosSeg As List(Of cArcosSegmentos) = Me.DividePoligonalesPorDN(lSeriePerfil)

            ' X shift for the current sheet: MargenHojas for each sheet after the first. For
            ' example, MargenHojas 500 on sheet 3 gives 1000, and on sheet 1 the shift is 0.
            Dim MargemPapel As Double = MargenHojas * (nHoja - 1)

            ' Tracks whether the band's title has been written yet; only its zero or non-zero
            ' state matters, and each band resets it.
            Dim oCounter As Object = 0
            For Each oArcoSegment In ListaArcosSeg
                ' fGetArcoVerticeSupport runs on every vertex of the segment before the first
                ' vertex's oArco is read on the next line.
                oArcoSegment.lArcoVertices.ForEach(Sub(oAV) Me.fGetArcoVerticeSupport(oAV))
                Dim oArco As cArcos = oArcoSegment.lArcoVertices(0).oArco
                ' A zero band height still produces all the geometry, but the If(dAlturaRect > 0,
                ' ...) tests then blank the labels, so the height decides whether the band shows
                ' text.
                dAlturaRect = Me.BoxTuberiasH
                ' Plot X is the chainage plus the sheet shift minus the branch start chainage. For
                ' example, pkIn 1250 with pkIniramal 1000 on sheet 2 with MargenHojas 500 gives
                ' 1250 + 500 - 1000 = 750.
                Dim FromX As Double = oArcoSegment.lArcoVertices(0).pkIn + MargemPapel - Me.pkIniramal
                ' Index 1 is read, so a segment must hold at least two vertices; the right edge
                ' gets the same shift as FromX.
                Dim ToX As Double = oArcoSegment.lArcoVertices(1).pkIn + MargemPapel - Me.pkIniramal
                ' Title rule shared by every band: the title is written at most once per band, for
                ' the first item that passes this test. On sheet 1 the item must start less than 1
                ' unit from the origin, so no title is drawn while items start further right. On
                ' later sheets the first item always passes. VB's And and Or evaluate both sides
                ' here.
                If (oCounter = 0 And (FromX - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                    oCounter += 1
                    ' The title is a vertical line set back dDistaciaTitulosBarras to the left of
                    ' the band start, spanning the band's height, with the band caption in its
                    ' Label.
                    oPolygon = oGAM.CreateLineFrom2Points(FromX - dDistaciaTitulosBarras, dYGuitarra, FromX - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)
                    Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    ddfBuffer.Shape = oPolygon
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_Mat"
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Tuberia", "")
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
                    fCursor.InsertFeature(ddfBuffer)
                End If

                ' Band cell for the segment: a rectangle from FromX to ToX covering the full band
                ' height, labelled with the arc's TUB_Material.
                oPolygon = oGAM.CreateRectangleFrom2Points(FromX, dYGuitarra, ToX, dYGuitarra + dAlturaRect)

                Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                oFeatureBuffer.Shape = oPolygon
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Mat_lines"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, oArco.TUB_Material, "")
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
                fCursor.InsertFeature(oFeatureBuffer)
                ' Baseline of the cell along the band's lower edge. Unlike the rectangle, it keeps
                ' the material label even when the height is zero, and it writes zero into all
                ' three offset fields.
                oPolygon = oGAM.CreateLineFrom2Points(FromX, dYGuitarra, ToX, dYGuitarra)

                oFeatureBuffer = fGDB.CreateFeatureBuffer()
                oFeatureBuffer.Shape = oPolygon
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Mat"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Label")) = oArco.TUB_Material
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = 0
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = 0
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = 0
                fCursor.InsertFeature(oFeatureBuffer)
            Next

            '----------------------------------------------------
            'Dibuja rectangulo Q
            ListaArcosSeg = Me.DividePoligonalesPorTUB_Q(lSeriePerfil)

            ' Each band below the material band lowers dYGuitarra before drawing, so it sits
            ' directly under the previous one. For example, a material band from -10 to -2 and
            ' BoxCaualesH 6 put this band from -16 to -10.
            dAlturaRect = BoxCaualesH
            dYGuitarra = dYGuitarra - dAlturaRect
            ' The counter is reset so the flow band gets its own title.
            oCounter = 0
            For Each oArcoSegment In ListaArcosSeg
                oArcoSegment.lArcoVertices.ForEach(Sub(oAV) Me.fGetArcoVerticeSupport(oAV))
                ' As in the material band, the label comes from the arc of the segment's first
                ' vertex, here taken from the segments of DividePoligonalesPorTUB_Q.
                Dim oArco As cArcos = oArcoSegment.lArcoVertices(0).oArco
                Dim FromX As Double = oArcoSegment.lArcoVertices(0).pkIn + MargemPapel - Me.pkIniramal
                Dim ToX As Double = oArcoSegment.lArcoVertices(1).pkIn + MargemPapel - Me.pkIniramal


                If (oCounter = 0 And (FromX - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                    oCounter += 1

                    oPolygon = oGAM.CreateLineFrom2Points(FromX - dDistaciaTitulosBarras, dYGuitarra, FromX - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)

                    Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    ddfBuffer.Shape = oPolygon
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_Q"
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Caudal (l/s)", "")
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                    ' The flow title writes zero offsets, whereas the material title wrote the
                    ' plot's offsets.
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = 0
                    fCursor.InsertFeature(ddfBuffer)
                End If

                oPolygon = oGAM.CreateRectangleFrom2Points(FromX, dYGuitarra, ToX, dYGuitarra + dAlturaRect)

                Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                oFeatureBuffer.Shape = oPolygon
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Q_Line"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, oArco.TUB_Q, "")
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
                fCursor.InsertFeature(oFeatureBuffer)


                ' Baseline along the band's lower edge, carrying the same TUB_Q label and offsets
                ' as the rectangle.
                oPolygon = oGAM.CreateLineFrom2Points(FromX, dYGuitarra, ToX, dYGuitarra)

                oFeatureBuffer.Shape = oPolygon
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Q"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, oArco.TUB_Q, "")
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
                fCursor.InsertFeature(oFeatureBuffer)
            Next

            '----------------------------------------------------
            'Dibuja rectangulo Slope/Radius
            Dim bDibujaPendientes As Boolean = True
            If bDibujaPendientes Then
                ' Slope segments are built from lTuberiaAV, not from lSeriePerfil, keeping only
                ' vertices with exactly one lTramoPend entry.
                ListaArcosSeg = Me.DividePoligonalesPorPendientes(lTuberiaAV.FindAll(Function(x) x.lTramoPend.Count = 1))

                dAlturaRect = BoxPendientesH
                dYGuitarra = dYGuitarra - dAlturaRect
                oCounter = 0
                For Each oArcoSegment In ListaArcosSeg
                    oArcoSegment.lArcoVertices.ForEach(Sub(oAV) Me.fGetArcoVerticeSupport(oAV))

                    Dim FromX As Double = oArcoSegment.lArcoVertices(0).pkIn + MargemPapel - Me.pkIniramal
                    Dim ToX As Double = oArcoSegment.lArcoVertices(1).pkIn + MargemPapel - Me.pkIniramal

                    If (oCounter = 0 And (FromX - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                        oCounter += 1

                        oPolygon = oGAM.CreateLineFrom2Points(FromX - dDistaciaTitulosBarras, dYGuitarra, FromX - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)

                        Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                        ddfBuffer.Shape = oPolygon
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_Slope/Radius"
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Pendiente (%) / Radio (m)", "")
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = 0
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = 0
                        ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = 0
                        fCursor.InsertFeature(ddfBuffer)
                    End If

                    ' Cell rectangle for a slope or radius segment, spanning the shifted chainages
                    ' of its first two vertices.
                    oPolygon = oGAM.CreateRectangleFrom2Points(FromX, dYGuitarra, ToX, dYGuitarra + dAlturaRect)

                    Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    oFeatureBuffer.Shape = oPolygon
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                    ' Straight segments go to the slope layers and any other segment type goes to
                    ' the radius layers. The same choice is repeated for the baseline below.
                    If oArcoSegment.tipo = cArcosSegmentos.TipoSegmento.recto Then
                        oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Slope_Line"
                    Else
                        oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Radius_Line"
                    End If

                    ' The same dPendiente value labels both kinds of segment, so for non-straight
                    ' segments it is the value shown in the radius layer.
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, oArcoSegment.dPendiente, "")
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
                    fCursor.InsertFeature(oFeatureBuffer)


                    ' Baseline at the band's lower edge, with the same layer choice and label as
                    ' the rectangle.
                    oPolygon = oGAM.CreateLineFrom2Points(FromX, dYGuitarra, ToX, dYGuitarra)

                    oFeatureBuffer = fGDB.CreateFeatureBuffer()
                    oFeatureBuffer.Shape = oPolygon
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                    If oArcoSegment.tipo = cArcosSegmentos.TipoSegmento.recto Then
                        oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Slope"
                    Else
                        oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Arcos_Radius"
                    End If

                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, oArcoSegment.dPendiente, "")
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                    oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
                    fCursor.InsertFeature(oFeatureBuffer)
                Next


            End If


            '----------------------------------------------------
            Dim offsetPlot As Int32 = PlotFinXAxis

            'Dibuja rectangulo Terreno
            dAlturaRect = BoxTerrenoH

            ' In the sampled bands the cells are not rectangles: a single horizontal line at the
            ' band's lower edge spans the full plot width, and each sample adds a vertical tick.
            dYGuitarra = dYGuitarra - dAlturaRect
            oPolygon = oGAM.CreateLineFrom2Points(PlotOrigenXAxis, dYGuitarra, PlotFinXAxis, dYGuitarra)

            Dim oFeatureBuffer1 As IFeatureBuffer = fGDB.CreateFeatureBuffer()
            oFeatureBuffer1.Shape = oPolygon
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("IDRamal")) = RamalID
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("Ramal")) = NomRamal
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("Layer")) = "Box_MDT_line"
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("RED")) = sRed
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("OffSetXPK")) = OffsetXPK
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("OffSetYZ")) = OffSetYZ
            oFeatureBuffer1.Value(oFeatureBuffer1.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
            fCursor.InsertFeature(oFeatureBuffer1)

            oCounter = 0
            AlcalzoDictAlRamal = False
            ' Samples X every dL units from PlotOrigenXAxis up to offsetPlot, which is
            ' PlotFinXAxis rounded to a whole number by the Int32 conversion. With dL 20 and
            ' origin 0 the ticks fall at 0, 20, 40 and so on. The loop variable is changed inside
            ' the loop so that the last tick lands on the profile end.
            For dx As Double = PlotOrigenXAxis To offsetPlot Step dL
                If (oCounter = 0 And (dx - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                    oCounter += 1

                    oPolygon = oGAM.CreateLineFrom2Points(dx - dDistaciaTitulosBarras, dYGuitarra, dx - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)

                    Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    ddfBuffer.Shape = oPolygon
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_MDT"
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Cota Terreno (m)", "")
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = 0
                    fCursor.InsertFeature(ddfBuffer)
                End If

                ' Chainage of the tick: plot X minus OffsetXPK. It is stored in the pk field and
                ' used for every lookup in this band.
                Dim pk As Double = dx - OffsetXPK
                Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                ' The tick spans the full band height at x = dx and is the only geometry a sample
                ' produces.
                oFeatureBuffer.Shape = oGAM.CreateLineFrom2Points(dx, dYGuitarra, dx, dYGuitarra + dAlturaRect)
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_MDT"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                ' Only the sampled bands fill the pk field.
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("pk")) = pk
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor

                ' Ground elevation interpolated from lSeriePerfil at the tick's chainage, rounded
                ' to two decimals for the label.
                Dim z As Double = Me.InterpolaZporPK(lSeriePerfil, dx - OffsetXPK)
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("label")) = If(dAlturaRect > 0, Math.Round(z, 2), "")
                fCursor.InsertFeature(oFeatureBuffer)

                ' End handling shared by the sampled bands. When the next step would pass the last
                ' pkIn of lSeriePerfil, dx is moved so that after the Step it lands 0.001 before
                ' that end, and the flag stops the loop after that tick is drawn. For example,
                ' with dL 20, OffsetXPK 0, last pkIn 95 and dx 80: 80 + 95 - 80 - 20 - 0.001 =
                ' 74.999, the Step gives 94.999, that tick is drawn, and the loop exits. If
                ' offsetPlot is below that X, the loop ends first.
                If AlcalzoDictAlRamal Then
                    Exit For
                ElseIf pk + dL > lSeriePerfil(lSeriePerfil.Count - 1).pkIn Then
                    dx = (dx + lSeriePerfil(lSeriePerfil.Count - 1).pkIn - pk - dL) - 0.001
                    AlcalzoDictAlRamal = True
                End If

            Next


            '----------------------------------------------------
            'Dibuja rectangulo BaseZanja
            dAlturaRect = BoxBaseRasaH

            ' The trench base band sits under the ground band and uses the same layout of boundary
            ' line and ticks.
            dYGuitarra = dYGuitarra - dAlturaRect
            oPolygon = oGAM.CreateLineFrom2Points(PlotOrigenXAxis, dYGuitarra, PlotFinXAxis, dYGuitarra)

            Dim oFeatureBuffer2 As IFeatureBuffer = fGDB.CreateFeatureBuffer()
            oFeatureBuffer2.Shape = oPolygon
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("IDRamal")) = RamalID
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("Ramal")) = NomRamal
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("Layer")) = "Box_PipeZ_Line"
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("RED")) = sRed
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("OffSetXPK")) = OffsetXPK
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("OffSetYZ")) = OffSetYZ
            oFeatureBuffer2.Value(oFeatureBuffer2.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
            fCursor.InsertFeature(oFeatureBuffer2)

            oCounter = 0
            AlcalzoDictAlRamal = False
            For dx As Double = PlotOrigenXAxis To offsetPlot Step dL
                If (oCounter = 0 And (dx - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                    oCounter += 1

                    oPolygon = oGAM.CreateLineFrom2Points(dx - dDistaciaTitulosBarras, dYGuitarra, dx - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)

                    Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    ddfBuffer.Shape = oPolygon
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_PipeZ"
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Cota Base Zanja (m)", "")
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = 0
                    fCursor.InsertFeature(ddfBuffer)
                End If

                Dim pk As Double = dx - OffsetXPK
                Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                oFeatureBuffer.Shape = oGAM.CreateLineFrom2Points(dx, dYGuitarra, dx, dYGuitarra + dAlturaRect)
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_PipeZ"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("pk")) = dx - OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor

                Dim labeltxt As Double = 0
                ' Pipe vertex at the tick's chainage, taken from lTuberiaAV; its Z and its arc id
                ' drive the label.
                Dim lTuberiaPoint As cArcosVertices = Me.GetMapPointFromPerfilPK(lTuberiaAV, dx - OffsetXPK)
                Dim z_ As Double = lTuberiaPoint.Z
                ' The arc is looked up by the vertex's IDArc to reach its ID_Seccion.
                Dim oArco_ As cArcos = oProjecte.GetArco2(lTuberiaPoint.IDArc)
                Dim oTAB_SeccionesTipo As cTab_SeccionesTipo
                ' An arc not found, or a section id missing from lTipo, leaves the bed depth at 0,
                ' so the label is then the bare pipe Z.
                If oArco_ IsNot Nothing AndAlso lTipo.TryGetValue(oArco_.ID_Seccion, oTAB_SeccionesTipo) Then
                    labeltxt = oTAB_SeccionesTipo.BaseCama
                End If
                ' The label is pipe Z minus the section's BaseCama. For example, Z 100.40 with
                ' BaseCama 0.15 gives 100.25.
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("label")) = If(dAlturaRect > 0, Math.Round(z_ - labeltxt, 2), "")
                fCursor.InsertFeature(oFeatureBuffer)

                If AlcalzoDictAlRamal Then
                    Exit For
                ElseIf pk + dL > lSeriePerfil(lSeriePerfil.Count - 1).pkIn Then
                    dx = (dx + lSeriePerfil(lSeriePerfil.Count - 1).pkIn - pk - dL) - 0.001
                    AlcalzoDictAlRamal = True
                End If


            Next

            '----------------------------------------------------
            'Dibuja rectangulo Escavacion
            Dim lMinE As New List(Of Double)
            dAlturaRect = BoxEscavacionH

            ' The excavation band goes under the trench base band, and its values are also
            ' gathered in lMinE for the statistics after the loop.
            dYGuitarra = dYGuitarra - dAlturaRect
            oPolygon = oGAM.CreateLineFrom2Points(PlotOrigenXAxis, dYGuitarra, PlotFinXAxis, dYGuitarra)

            Dim oFeatureBuffer4 As IFeatureBuffer = fGDB.CreateFeatureBuffer()
            oFeatureBuffer4.Shape = oPolygon
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("IDRamal")) = RamalID
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("Ramal")) = NomRamal
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("Layer")) = "Box_Depth_line"
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("RED")) = sRed
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("OffSetXPK")) = OffsetXPK
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("OffSetYZ")) = OffSetYZ
            oFeatureBuffer4.Value(oFeatureBuffer4.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
            fCursor.InsertFeature(oFeatureBuffer4)

            oCounter = 0
            AlcalzoDictAlRamal = False
            For dx As Double = PlotOrigenXAxis To offsetPlot Step dL
                If (oCounter = 0 And (dx - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                    oCounter += 1

                    oPolygon = oGAM.CreateLineFrom2Points(dx - dDistaciaTitulosBarras, dYGuitarra, dx - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)

                    Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    ddfBuffer.Shape = oPolygon
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_Depth"
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Altura Escavación (m)", "")
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = 0
                    fCursor.InsertFeature(ddfBuffer)
                End If

                Dim pk As Double = dx - OffsetXPK
                Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                oFeatureBuffer.Shape = oGAM.CreateLineFrom2Points(dx, dYGuitarra, dx, dYGuitarra + dAlturaRect)
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_Depth"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("pk")) = dx - OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor

                ' Both series are sampled at the same chainage: ground from lSeriePerfil and pipe
                ' from lTuberiaAV.
                Dim zz As Double = Me.InterpolaZporPK(lSeriePerfil, dx - OffsetXPK)
                Dim lTuberiaPoint As cArcosVertices = Me.GetMapPointFromPerfilPK(lTuberiaAV, dx - OffsetXPK)
                Dim zzbase As Double = lTuberiaPoint.Z
                Dim dBaseCama As Double = 0
                Dim oArco As cArcos = oProjecte.GetArco2(lTuberiaPoint.IDArc)
                Dim oTAB_SeccionesTipo As cTab_SeccionesTipo
                If oArco IsNot Nothing AndAlso lTipo.TryGetValue(oArco.ID_Seccion, oTAB_SeccionesTipo) Then
                    dBaseCama = oTAB_SeccionesTipo.BaseCama
                End If

                ' Excavation height is the ground elevation minus the trench base (pipe Z less
                ' BaseCama). For example, ground 102.50, pipe Z 100.40 and BaseCama 0.15 give
                ' 102.50 - 100.25 = 2.25.
                Dim e As Double = zz - (zzbase - dBaseCama)
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("label")) = If(dAlturaRect > 0, Math.Round(e, 2), "")
                ' Every tick drawn in this band adds its value, so the list holds one entry per
                ' tick.
                lMinE.Add(e)
                fCursor.InsertFeature(oFeatureBuffer)

                If AlcalzoDictAlRamal Then
                    Exit For
                ElseIf pk + dL > lSeriePerfil(lSeriePerfil.Count - 1).pkIn Then
                    dx = (dx + lSeriePerfil(lSeriePerfil.Count - 1).pkIn - pk - dL) - 0.001
                    AlcalzoDictAlRamal = True
                End If

            Next
            ' Average, Min and Max throw on an empty list. That happens only when the loop drew no
            ' tick, and the exception then ends in the Catch before the cover band and the Flush.
            Dim avgScal = lMinE.Average()
            Dim minE = lMinE.Min()
            Dim maxE = lMinE.Max()
            ' A new list collects the values of the cover band.
            lMinE = New List(Of Double)
            '----------------------------------------------------
            'Dibuja rectangulo Cubrimiento
            dAlturaRect = BoxRecobrimentoH

            ' The cover band is the last and lowest band of the table.
            dYGuitarra = dYGuitarra - dAlturaRect
            oPolygon = oGAM.CreateLineFrom2Points(PlotOrigenXAxis, dYGuitarra, PlotFinXAxis, dYGuitarra)

            Dim oFeatureBuffer5 As IFeatureBuffer = fGDB.CreateFeatureBuffer()
            oFeatureBuffer5.Shape = oPolygon
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("IDRamal")) = RamalID
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("Ramal")) = NomRamal
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("Layer")) = "Box_PipeCover_line"
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("RED")) = sRed
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("OffSetXPK")) = OffsetXPK
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("OffSetYZ")) = OffSetYZ
            oFeatureBuffer5.Value(oFeatureBuffer5.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor
            fCursor.InsertFeature(oFeatureBuffer5)

            oCounter = 0
            AlcalzoDictAlRamal = False
            For dx As Double = PlotOrigenXAxis To offsetPlot Step dL
                ' In this band pk is computed before the title check and reused for all the
                ' lookups below.
                Dim pk As Double = dx - OffsetXPK
                If (oCounter = 0 And (dx - MargenHojas * (nHoja - 1)) < 1) Or (nHoja > 1 And oCounter = 0) Then
                    oCounter += 1
                    oPolygon = oGAM.CreateLineFrom2Points(dx - dDistaciaTitulosBarras, dYGuitarra, dx - dDistaciaTitulosBarras, dYGuitarra + dAlturaRect)

                    Dim ddfBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                    ddfBuffer.Shape = oPolygon
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("IDRamal")) = RamalID
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Ramal")) = NomRamal
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Layer")) = "Title_Box_PipeCover"
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("Label")) = If(dAlturaRect > 0, "Recubrimiento (m)", "")
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("RED")) = sRed
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetXPK")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZ")) = 0
                    ddfBuffer.Value(ddfBuffer.Fields.FindField("OffSetYZFactor")) = 0
                    fCursor.InsertFeature(ddfBuffer)
                End If

                Dim oFeatureBuffer As IFeatureBuffer = fGDB.CreateFeatureBuffer()
                oFeatureBuffer.Shape = oGAM.CreateLineFrom2Points(dx, dYGuitarra, dx, dYGuitarra + dAlturaRect)
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("IDRamal")) = RamalID
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Ramal")) = NomRamal
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("Layer")) = "Box_PipeCover"
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("RED")) = sRed
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("pk")) = pk
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetXPK")) = OffsetXPK
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZ")) = OffSetYZ
                oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("OffSetYZFactor")) = OffsetYZFactor

                ' Ground elevation at the tick, the same sampling as in the ground band.
                Dim zz As Double = Me.InterpolaZporPK(lSeriePerfil, pk)
                Dim lTuberiaPoint As cArcosVertices = Me.GetMapPointFromPerfilPK(lTuberiaAV, pk)
                Dim oArco As cArcos
                Dim pointzdbl As Double = lTuberiaPoint.Z
                ' A pipe Z of -9999 is treated as no value: the tick is still drawn but gets no
                ' label and adds nothing to lMinE. The same happens when the arc is not found.
                If pointzdbl <> -9999 Then
                    Dim pktab = dx - OffsetXPK
                    oArco = oProjecte.GetArco2(lTuberiaPoint.IDArc)
                    If oArco IsNot Nothing Then
                        ' Top of pipe is pipe Z plus TUB_DExt divided by 1000, and the cover is
                        ' the ground minus that. For example, ground 102.50, Z 100.00 and TUB_DExt
                        ' 300 give a top of 100.30 and a cover of 2.20.
                        Dim label_ As Double = pointzdbl + oArco.TUB_DExt / 1000
                        Dim eLabel As Double = zz - label_
                        lMinE.Add(eLabel)
                        oFeatureBuffer.Value(oFeatureBuffer.Fields.FindField("label")) = If(dAlturaRect > 0, Math.Round(eLabel, 2), "")
                    End If

                End If

                ' The tick is inserted whether or not a label was set above.
                fCursor.InsertFeature(oFeatureBuffer)

                If AlcalzoDictAlRamal Then
                    Exit For
                ElseIf pk + dL > lSeriePerfil(lSeriePerfil.Count - 1).pkIn Then
                    dx = (dx + lSeriePerfil(lSeriePerfil.Count - 1).pkIn - pk - dL) - 0.001
                    AlcalzoDictAlRamal = True
                End If
            Next
            ' This list can be empty even when ticks were drawn, since skipped ticks add nothing.
            ' In that case these statistics are 0.
            Dim avgScalCub = lMinE.DefaultIfEmpty().Average()
            Dim minECub = lMinE.DefaultIfEmpty().Min()
            Dim maxECub = lMinE.DefaultIfEmpty().Max()


            ' Writes the rows the buffered cursor still holds. This is reached only when every
            ' band finished without an exception.
            fCursor.Flush()

            ' Releases the COM insert cursor once its rows have been flushed.
            If Runtime.InteropServices.Marshal.IsComObject(fCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(fCursor)


        Catch ex As Exception
            ' A failure in any band is shown in a message box with its stack trace and is not
            ' rethrown, so the caller continues as if the method had returned normally.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

End Class
