' Sizes a fixed-tilt photovoltaic field that drives a pump, compares its monthly PVGIS production
' with the pump's monthly energy use, and draws the field outline and panel blocks as graphics on
' the ArcMap view. Layout and pumping inputs live in text boxes, and every trigger (Enter,
' TextChanged on layout boxes, the debounced mouse wheel, the buttons, choosing a node) ends in
' CalculaTodo. CalculaTodo derives shadow spacing and totals into derived boxes, copies all boxes
' into m_oParqueSolar, starts the asynchronous balance and then draws. The balance awaits the
' PVGIS request, so drawing finishes first and the chart, grid and ratio arrive later, while a
' request counter drops answers overtaken by newer ones. Pumping figures come from the node chosen
' in cbxNode: its downstream TOM nodes give areas and monthly volumes, and its child arcs give
' flows, with every monthly helper returning twelve zero entries while no node is chosen.
Option Compare Text
Imports System.Globalization
Imports System.Windows.Forms.DataVisualization.Charting
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geometry
Public Class frmParqueSolar
    ''' <summary>
    ''' Gate read by the TextChanged and check-box handlers, so text the designer puts into the
    ''' boxes before Load finishes does not start CalculaTodo.
    ''' </summary>
    Public bForHasCompletelyLoaded = False

    ''' <summary>
    ''' Center handed to every CalculaTodo call from this form; it is set from outside, and while it
    ''' is Nothing DibujarParqueSolar returns without drawing.
    ''' </summary>
    Property m_PtCenterClick As IPoint
    Property m_TiempoBombeoDic As Dictionary(Of Integer, Double)
    ''' <summary>
    ''' Project loaded in Load for the simulation selected in theRedesListCtrl; its nodes fill
    ''' cbxNode, and its Calcular2_ArcoQDiseno is run on the chosen node's child arcs.
    ''' </summary>
    Dim m_oProjecte As cProjecte
    ''' <summary>
    ''' The EB or RES node picked in cbxNode; while it is Nothing the volume, flow, time and
    ''' consumption helpers return twelve zero entries and CalcuaQMaxBombeo returns 0.
    ''' </summary>
    Dim m_oStudyNode As cNodos
    ''' <summary>
    ''' Set only when a node is selected, from CalculaSupDS divided by 10000; RellenarGrid divides
    ''' monthly volumes by it to get the per-hectare row.
    ''' </summary>
    Dim m_SupHa As Double   'Superficie a regar, por diseño, en ha
    ''' <summary>
    ''' Receives every form value in ActualizaClaseParqueSolarDesdeFormulario; Button2 persists it
    ''' through SaveParqueSolar without recalculating, so it saves whatever the last copy held.
    ''' </summary>
    Dim m_oParqueSolar As cParqueSolar

    ''' <summary>
    ''' Outer rotated rectangle from the last draw, sized from LTot and HTot plus one corridor
    ''' width.
    ''' </summary>
    Dim m_polyParque As IPolygon
    ''' <summary>
    ''' Multi-ring polygon with one ring per panel block, rebuilt on each draw and copied into
    ''' MatrizGeometry by ActualizaClaseParqueSolarDesdeFormulario.
    ''' </summary>
    Dim m_polyMatriz As IPolygon
    ''' <summary>
    ''' Map elements from the last draw, kept so the next DibujarParqueSolar can find and delete
    ''' them before adding new ones.
    ''' </summary>
    Dim m_ParqueElement As IElement
    Dim m_TextoParque As IElement
    Dim m_MatrizElement As IElement

    ''' <summary>
    ''' Debounce for the mouse wheel: each wheel step stops and restarts the 200 ms interval, so a
    ''' quick run of steps ends in a single CalculaTodo on the tick.
    ''' </summary>
    Private WithEvents m_timerCalculo As New System.Windows.Forms.Timer
    ' Numbers the PVGIS requests, so that only the answer to the latest one is shown.
    Dim m_iPeticionPVGis As Integer

    Public Sub New()
        InitializeComponent()
    End Sub
    ''' <summary>
    ''' Runs the action on the UI thread; Invoke blocks until it finishes, so values the action
    ''' assigns are set when this returns. After an Await in a form event, the continuation normally
    ''' resumes on the UI thread already, which takes the direct branch.
    ''' </summary>
    Private Sub EjecutarEnUI(accion As Action)
        If Me.InvokeRequired Then
            Me.Invoke(accion)   ' Marshal a UI thread
        Else
            accion() ' Ya estamos en el UI thread
        End If
    End Sub
    ''' <summary>
    ''' Copies every box, including the derived ones (txtdMin, txtHPlanta, txtLTot, txtHTot and
    ''' lblRatio), into m_oParqueSolar. Each must hold text CDbl accepts in the current culture; the
    ''' derived boxes are not covered by the IsNumeric guard in CalculaTodo and are filled by
    ''' CalculaDimensionesPlataSolar and the balance.
    ''' </summary>
    Private Sub ActualizaClaseParqueSolarDesdeFormulario()
        Dim m_NumPlacasPorCadena As Double = CDbl(txtNumPlacasPorCadena.Text)
        Dim m_NumCadenas As Double = CDbl(txtNumCadenas.Text)
        Dim m_NumMatriz As Double = CDbl(txtNumMatriz.Text)
        Dim m_EntrePlacas As Double = CDbl(txtDisPlacas.Text)
        Dim m_EntreCadenas As Double = CDbl(txtdMin.Text)
        Dim m_Entrepasillo As Double = CDbl(txtPasillo.Text)
        Dim m_H As Double = CDbl(txtH.Text)
        Dim m_L As Double = CDbl(txtL.Text)
        Dim m_HPlanta As Double = CDbl(txtHPlanta.Text)
        Dim m_LTot As Double = CDbl(txtLTot.Text)
        Dim m_HTot As Double = CDbl(txtHTot.Text)
        Dim m_Lat As String = txtLat.Text
        Dim m_Lon As String = txtLon.Text
        ' Example: a 450 W panel gives 0.45 kW.
        Dim m_peakpower As Double = CDbl(txtPeak.Text) / 1000 'pasar de W a KW
        Dim m_loss As Double = CDbl(txtLoss.Text)
        Dim m_Inclinacion As Double = CDbl(txtAngle.Text)
        Dim m_azimuth As Double = CDbl(txtAspect.Text)

        Dim m_oPVGis As New cPVGis
        Dim m_getOptimalAngles As Boolean = False
        ' Panels per string times strings times blocks, for example 20 x 2 x 10 = 400; the result
        ' is held in a Short, so the product must stay within 32767 or the conversion throws
        ' OverflowException.
        Dim m_NumPlacasTotalParque As Short = CDbl(txtNumCadenas.Text) * CDbl(txtNumMatriz.Text) * CDbl(txtNumPlacasPorCadena.Text)
        ' Field peak power in kW, for example 0.45 kW x 400 panels = 180 kW.
        Dim m_peakpowerTotal As Double = m_peakpower * m_NumPlacasTotalParque

        Dim m_TiempoBombeoDic As New Dictionary(Of Integer, Double)
        Dim m_HMano As Double = CDbl(txtPMin.Text)
        Dim m_bUsaQMes As Boolean = chkUseQMes.Checked
        Dim m_EFMotor As Double = CDbl(txtEfMotor.Text)
        Dim m_QMax As Double = CDbl(txtQMax.Text)
        Dim m_Ratio As Double = -9999
        ' Within CalculaTodo this runs before DibujarParqueSolar, so it first receives the polygon
        ' from the preceding draw; the second call at the end of the balance stores the one drawn
        ' meanwhile.
        m_oParqueSolar.MatrizGeometry = m_polyMatriz
        m_oParqueSolar.lat = m_Lat
        m_oParqueSolar.lon = m_Lon
        m_oParqueSolar.HPlaca = m_H
        m_oParqueSolar.LPlaca = m_L
        m_oParqueSolar.HPlacaPlanta = m_HPlanta
        m_oParqueSolar.peakpowerPlaca = m_peakpower
        m_oParqueSolar.loss = m_loss
        m_oParqueSolar.inclinacion = m_Inclinacion
        m_oParqueSolar.azimuth = m_azimuth
        m_oParqueSolar.getOptimalAngles = m_getOptimalAngles
        m_oParqueSolar.NumPlacasTotalParque = m_NumPlacasTotalParque
        m_oParqueSolar.NumPlacasCadena = m_NumPlacasPorCadena
        m_oParqueSolar.NumCadenas = m_NumCadenas
        m_oParqueSolar.NumMatriz = m_NumMatriz
        m_oParqueSolar.EntrePlacas = m_EntrePlacas
        m_oParqueSolar.EntreCadenas = m_EntreCadenas
        m_oParqueSolar.Entrepasillo = m_Entrepasillo
        m_oParqueSolar.peakpowerTotal = m_peakpowerTotal
        m_oParqueSolar.LTot = m_LTot
        m_oParqueSolar.HTot = m_HTot
        m_oParqueSolar.HMano = m_HMano
        m_oParqueSolar.bUsaQMes = m_bUsaQMes
        m_oParqueSolar.EFMotor = m_EFMotor
        m_oParqueSolar.QMax = m_QMax
        ' lblRatio holds the ratio written by the last completed balance; a call made before that
        ' balance finishes stores the preceding value.
        Dim dRatioCalculado As Double = CDbl(lblRatio.Text)
        m_oParqueSolar.ratio = dRatioCalculado
    End Sub
    ''' <summary>
    ''' Load order matters: the timer interval and m_oParqueSolar are set up before any handler can
    ''' use them, the grid is built before any RellenarGrid, and the node list is filled before
    ''' handlers are attached. No PVGIS query or drawing happens here.
    ''' </summary>
    Private Sub frmParqueSolar_Load(sender As Object, e As EventArgs) Handles Me.Load
        OcultarEstado()
        m_timerCalculo.Interval = 200   ' ms
        ' Must exist before ActualizaClaseParqueSolarDesdeFormulario at the end of Load and before
        ' any node selection writes HMano into it.
        m_oParqueSolar = New cParqueSolar(g_oGlobals.sGeoPath)

        Dim cultureInfoRequest As CultureInfo = System.Windows.Forms.Application.CurrentCulture.Clone()
        cultureInfoRequest.NumberFormat.NumberDecimalSeparator = ","
        cultureInfoRequest.NumberFormat.NumberGroupSeparator = "."

        bForHasCompletelyLoaded = True

        ' RellenarGrid writes rows 0 to 5 and cells 1 to 13 by index, so the rows and columns
        ' built here must exist first.
        PrepararGrid()

        ' The same simulation name drives both the project load and the network filter for the
        ' node list.
        Dim strSimulationName As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, False)
        m_oProjecte = New cProjecte(g_oGlobals.sConnString, strSimulationName, g_oGlobals, 1, True, False, False, True, False, Nothing, False, False)
        ' Only nodes of that network whose TIPUS is EB or RES are offered; Option Compare Text
        ' makes these string comparisons case-insensitive.
        For Each oNode As cNodos In m_oProjecte.lNodes.FindAll(Function(w) w.RED = strSimulationName And (w.TIPUS = "EB" Or w.TIPUS = "RES"))
            cbxNode.Items.Add(oNode)
        Next

        ' Wheel and key filters are attached here once, since Load runs once per form instance.
        ActivaEventos()
        ActualizaClaseParqueSolarDesdeFormulario()
        bForHasCompletelyLoaded = True
    End Sub
    ''' <summary>
    ''' Order matters: CalculaDimensionesPlataSolar writes txtdMin, txtHPlanta, txtLTot, txtHTot and
    ''' possibly txtDistCadenas, which the copy and the balance then read. CalcularBalanceEnergetico
    ''' is an Async Sub that returns at its first Await, so DibujarParqueSolar runs before the PVGIS
    ''' answer and the chart and grid refresh later.
    ''' </summary>
    Public Sub CalculaTodo(PtCentro As IPoint)
        ' A box left empty or holding an unfinished number ("-") is not calculated, as with the wheel:
        ' the form waits for a number instead of failing in the conversions below.
        If Not {txtNumPlacasPorCadena, txtNumCadenas, txtNumMatriz, txtDisPlacas, txtPasillo, txtH, txtL, txtPeak, txtLoss, txtAngle, txtAspect, txtPMin, txtEfMotor, txtQMax}.All(Function(t) IsNumeric(t.Text)) Then Exit Sub
        CalculaDimensionesPlataSolar()
        ActualizaClaseParqueSolarDesdeFormulario()
        CalcularBalanceEnergetico()
        DibujarParqueSolar(m_oParqueSolar, PtCentro)
    End Sub
    ''' <summary>
    ''' Recalculates on demand with the stored center point.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        CalculaTodo(m_PtCenterClick)
    End Sub
    ''' <summary>
    ''' Refresh repaints the label at once, so it shows even while the UI thread stays busy
    ''' afterwards.
    ''' </summary>
    Private Sub MostrarEstado()
        lblEstado.Visible = True
        lblEstado.Refresh()
        Me.Cursor = Cursors.WaitCursor
    End Sub
    Private Sub OcultarEstado()
        lblEstado.Visible = False
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ActivaEventos()
        Me.KeyPreview = True    'captura los eventos de teclado para poder perder el foco con el enter

        '--------------------------------------------------------------------------------
        'wheel mouse 
        '--------------------------------------------------------------------------------
        AddHandler txtAngle.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtAspect.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtDisPlacas.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtDistCadenas.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtH.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtL.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtLoss.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtNumCadenas.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtNumMatriz.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtNumPlacasPorCadena.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtPasillo.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtPeak.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtPMin.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtQMax.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtSup.MouseWheel, AddressOf MiTextBox_MouseWheel
        AddHandler txtEfMotor.MouseWheel, AddressOf MiTextBox_MouseWheel


        '--------------------------------------------------------------------------------
        ' FILTRA EVENTOS DE TECLAS PARA QUE SOLO SE GENEREN NUMEROS E INTRO
        '--------------------------------------------------------------------------------
        AddHandler txtAngle.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtAspect.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtDisPlacas.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtDistCadenas.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtH.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtL.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtLoss.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtNumCadenas.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtNumMatriz.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtNumPlacasPorCadena.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtPasillo.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtPeak.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtPMin.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtQMax.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtSup.KeyPress, AddressOf MiTextBox_KeyPress
        AddHandler txtEfMotor.KeyPress, AddressOf MiTextBox_KeyPress
    End Sub
    ''' <summary>
    ''' Setting Handled drops the character before it reaches the box. Text pasted with Ctrl+V
    ''' passes as a control key and is not filtered, which leaves the IsNumeric guard in CalculaTodo
    ''' as the final check.
    ''' </summary>
    Private Sub MiTextBox_KeyPress(sender As Object, e As KeyPressEventArgs)
        ' With a comma culture this is ",", so a typed "." is rejected.
        Dim sep = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' Control keys, digits, the culture's decimal separator and a minus sign at any position
        ' pass. Final validity is checked when CalculaTodo reads the boxes.
        If Not Char.IsControl(e.KeyChar) AndAlso Not Char.IsDigit(e.KeyChar) AndAlso e.KeyChar.ToString() <> sep AndAlso e.KeyChar <> "-"c Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Steps the number under the mouse: 1 per notch, 0.1 with Ctrl, 10 with Shift, and 1 again
    ''' with both. Example: 25 with Shift and wheel up gives 35. Text that does not parse is left
    ''' unchanged, and the timer is not restarted.
    ''' </summary>
    Private Sub MiTextBox_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Dim txt As TextBox = CType(sender, TextBox)
        Dim step_val As Decimal = 1D

        Dim val As Decimal
        If Decimal.TryParse(txt.Text, System.Globalization.NumberStyles.Any, CultureInfo.CurrentCulture, val) Then
            Dim incremento As Decimal = step_val
            If (Control.ModifierKeys And Keys.Control) = Keys.Control Then incremento /= 10
            If (Control.ModifierKeys And Keys.Shift) = Keys.Shift Then incremento *= 10

            If e.Delta > 0 Then
                val += incremento
            Else
                val -= incremento
            End If

            ' Clamp dentro de Min/Max
            If sender.Name = "txtAspect" Then
                val = Math.Max(-1000000D, Math.Min(1000000D, val))
            Else
                val = Math.Max(Decimal.Zero, Math.Min(1000000D, val))
            End If

            ' Formatea con hasta 8 decimales
            txt.Text = val.ToString("0.########")

            ' Mueve el cursor al final
            txt.SelectionStart = txt.Text.Length

            m_timerCalculo.Stop()
            m_timerCalculo.Start()
        End If
    End Sub
    ''' <summary>
    ''' Stopping first makes the timer fire only once per burst of wheel steps.
    ''' </summary>
    Private Sub tmrCalculo_Tick(sender As Object, e As EventArgs) Handles m_timerCalculo.Tick
        m_timerCalculo.Stop()
        CalculaTodo(m_PtCenterClick)
    End Sub
    ''' <summary>
    ''' Builds the fixed grid layout: column 0 holds labels, columns 1 to 12 hold months and column
    ''' 13 holds totals. Rows 0 to 5 are production, consumption, balance, volume per hectare, flow
    ''' and time, and RellenarGrid relies on exactly this order.
    ''' </summary>
    Private Sub PrepararGrid()
        Try
            ' Limpiar el DataGridView
            dgvMensual.Columns.Clear()

            ' Crear columnas para los meses
            dgvMensual.Columns.Add("Concepto", "Concepto")
            dgvMensual.Columns("Concepto").Width = 120
            Dim nombre_mes As String() = New String() {"Ene", "Feb", "Mar", "Abr", "May", "Jun", "Jul", "Ago", "Sep", "Oct", "Nov", "Dic"}
            For i As Integer = 0 To 11
                dgvMensual.Columns.Add("M" & (i + 1).ToString(), nombre_mes(i)) ' Enero a Diciembre
            Next

            ' Columna de totales
            dgvMensual.Columns.Add("Total", "Total")
            dgvMensual.Columns("Total").Width = 120
            dgvMensual.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells
            ' Numeric type, one-decimal format and right alignment apply to every month column and
            ' the total column; the initial zeros display as 0.0.
            For i As Integer = 1 To 13
                dgvMensual.Columns(i).ValueType = GetType(Double)              ' Tipo de valor numérico
                dgvMensual.Columns(i).DefaultCellStyle.Format = "N1"
                dgvMensual.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next

            ' Filas iniciales
            Try
                dgvMensual.Rows.Clear() ' Limpiar filas existentes

                ' Fila para la producción
                Dim rowP As New DataGridViewRow()
                rowP.CreateCells(dgvMensual)
                rowP.Cells(0).Value = "Energ. Producción (kWh)"
                For i As Integer = 1 To 13
                    rowP.Cells(i).Value = 0 ' Inicializar con 0
                Next

                dgvMensual.Rows.Add(rowP) ' Añadir la fila al grid


                Dim rowC As New DataGridViewRow()
                rowC.CreateCells(dgvMensual)
                rowC.Cells(0).Value = "Energ. Consumo  (kWh)"
                For i As Integer = 1 To 13
                    rowC.Cells(i).Value = 0 ' Inicializar con 0
                Next

                dgvMensual.Rows.Add(rowC) ' Añadir la fila al grid


                Dim rowB As New DataGridViewRow()
                rowB.CreateCells(dgvMensual)
                rowB.Cells(0).Value = "Balance (kWh)"
                For i As Integer = 1 To 13
                    rowB.Cells(i).Value = 0 ' Inicializar con 0
                Next

                dgvMensual.Rows.Add(rowB) ' Añadir la fila al grid


                Dim rowV As New DataGridViewRow()
                rowV.CreateCells(dgvMensual)
                rowV.Cells(0).Value = "Volumen (m3/ha)"
                For i As Integer = 1 To 13
                    rowV.Cells(i).Value = 0 ' Inicializar con 0
                Next

                dgvMensual.Rows.Add(rowV) ' Añadir la fila al grid


                Dim rowQ As New DataGridViewRow()
                rowQ.CreateCells(dgvMensual)
                rowQ.Cells(0).Value = "Caudal (m3/s)"
                For i As Integer = 1 To 13
                    rowQ.Cells(i).Value = 0 ' Inicializar con 0
                Next

                dgvMensual.Rows.Add(rowQ) ' Añadir la fila al grid

                Dim rowT As New DataGridViewRow()
                rowT.CreateCells(dgvMensual)
                rowT.Cells(0).Value = "Tiempo (h)"
                For i As Integer = 1 To 13
                    rowT.Cells(i).Value = 0 ' Inicializar con 0
                Next

                dgvMensual.Rows.Add(rowT) ' Añadir la fila al grid

            Catch ex As Exception
                MsgBox(ex.StackTrace)
            End Try

        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reads and clamps the boxes, awaits the PVGIS monthly production, derives monthly volumes,
    ''' flows, pumping energy and times from the chosen node, then updates the chart, grid, power
    ''' boxes and ratio. Writing a clamped value back to a box listed in txtAngle_TextChanged raises
    ''' TextChanged and starts a nested CalculaTodo before this one continues.
    ''' </summary>
    Private Async Sub CalcularBalanceEnergetico()
        Try
            '-------------------------------------------------------------------------------------
            'LEEMOS LOS VALORES QUE PUEDEN HABER CENDIO EN MANUAL LAS CAJAS DE TEXTO
            'CALCULAMOS VALORES DERIVADOS C HPLACA Y CLPLACA FINALMENTE EL GRID DE ENERGÍA
            '-------------------------------------------------------------------------------------

            Dim m_NumPlacasPorCadena As Double = CDbl(txtNumPlacasPorCadena.Text)
            ' Counts have a floor of 1, so 0 or a negative count becomes 1 both here and in the
            ' box.
            If m_NumPlacasPorCadena < 1 Then
                m_NumPlacasPorCadena = 1
                txtNumPlacasPorCadena.Text = 1
            End If
            Dim m_NumCadenas As Double = CDbl(txtNumCadenas.Text)
            If m_NumCadenas < 1 Then
                m_NumCadenas = 1
                txtNumCadenas.Text = 1
            End If
            Dim m_NumMatriz As Double = CDbl(txtNumMatriz.Text)
            If m_NumMatriz < 1 Then
                m_NumMatriz = 1
                txtNumMatriz.Text = 1
            End If

            Dim m_EntrePlacas As Double = CDbl(txtDisPlacas.Text)                                             'Distancia en mm
            Dim m_EntreCadenas As Double = CDbl(txtdMin.Text)
            Dim m_Entrepasillo As Double = CDbl(txtPasillo.Text)
            Dim m_H As Double = CDbl(txtH.Text)                                                                'Longitud del panel
            Dim m_L As Double = CDbl(txtL.Text)                                                                'Anchura del panel
            Dim m_HPlanta As Double = CDbl(txtHPlanta.Text)                                                    'Altura en planta
            Dim m_LTot As Double = CDbl(txtLTot.Text)
            Dim m_HTot As Double = CDbl(txtHTot.Text)
            Dim m_Lat As String = txtLat.Text
            Dim m_Lon As String = txtLon.Text
            Dim m_EfMotor As Double = CDbl(txtEfMotor.Text)
            ' Efficiency is clamped to 1..100 percent (0 becomes 1, 150 becomes 100), which keeps
            ' the divisor in the power formula above zero.
            m_EfMotor = Math.Max(1, Math.Min(100, m_EfMotor))
            txtEfMotor.Text = m_EfMotor

            'CASOS ESPECIALES
            Dim m_peakpower As Double = CDbl(txtPeak.Text) / 1000                                   'pasar de W a KW
            Dim m_loss As Double = CDbl(txtLoss.Text)
            Dim m_Inclinacion As Double = CDbl(txtAngle.Text)
            ' Tilt is capped at 90 degrees; no lower bound is applied here.
            If m_Inclinacion >= 90 Then
                m_Inclinacion = 90
                txtAngle.Text = 90
            End If
            Dim m_azimuth As Double = CDbl(txtAspect.Text)
            Dim m_oPVGis As New cPVGis

            Dim m_getOptimalAngles As Boolean = False
            ' Read again from the boxes after the clamps above, so the clamped counts are used.
            Dim m_NumPlacasTotalParque As Short = Math.Round(CDbl(txtNumCadenas.Text) * CDbl(txtNumMatriz.Text) * CDbl(txtNumPlacasPorCadena.Text))
            Dim m_peakpowerTotal As Double = m_peakpower * m_NumPlacasTotalParque

            Dim resultPV As cPVGISResult
            m_iPeticionPVGis += 1
            Dim iPeticion As Integer = m_iPeticionPVGis
            Try
                ' Control returns to CalculaTodo at this Await. Latitude and longitude are passed
                ' as the raw box text, and power is passed as the whole field's kWp.
                resultPV = Await cPVGis.GetPVGISAsync(m_Lat, m_Lon, m_peakpowerTotal, m_loss, m_Inclinacion, m_azimuth, m_getOptimalAngles)
            Catch ex As Exception
                ' On failure the chart, grid, ratio and m_oParqueSolar keep their previous values.
                MsgBox("Error llamando a la API: " & ex.Message)
                Exit Sub
            End Try
            ' A later request was sent while this one waited: its answer, not this older one, is shown.
            If iPeticion <> m_iPeticionPVGis Then Exit Sub

            'DESDE AQUI EMPEZAMOS CON EL NUEVO CÁLCULO.
            Dim m_ConsumoBombeo As New Dictionary(Of Integer, Double)

            '-----------------------------------------------------------------------------------
            'DESDE AQUI CALCULAMOS LOS VALORES QUE VIENEN DADOS POR EL PROYECTO (IERREGSUP, QCLEM)
            '-----------------------------------------------------------------------------------
            Dim m_HMano As Double = CDbl(txtPMin.Text)
            ' Head comes from txtPMin, which a node selection fills with the node's PMin.
            Dim m_bUsaQMes As Boolean = chkUseQMes.Checked
            ' Percent to fraction: 75 becomes 0.75.
            Dim m_FactorEfMotor As Double = m_EfMotor / 100
            Dim m_QMax As Double = CDbl(txtQMax.Text)

            ' Monthly keys 1 to 12; volumes are in m3, flows in l/s, consumption in kWh and times
            ' in hours.
            Dim m_VolumenRiego As Dictionary(Of Integer, Double) = CalculaVolumenesRiego()
            ' Passed ByRef and raised to the largest monthly power; it starts far below any
            ' computed power, so the first positive month replaces it.
            Dim m_PotBombeo As Double = -9999
            ' The helper is declared As Object, and late binding assigns its dictionary here.
            Dim m_CaudalBombeo As Dictionary(Of Integer, Double) = CalculaCaudelsBombeo(m_QMax, m_bUsaQMes)
            ' Example: Q = 50 l/s, head 40 m, efficiency 0.75 gives 9.8 x 50 x 40 / 1000 / 0.75 =
            ' 26.13 kW; 18000 m3 at 180 m3/h takes 100 h, so the month uses about 2613 kWh.
            m_ConsumoBombeo = CalculaConsumoInyecciondirecta(m_HMano, m_FactorEfMotor, m_VolumenRiego, m_CaudalBombeo, m_PotBombeo)
            Dim m_TiempoBombeo As Dictionary(Of Integer, Double) = CalculaTiemposBombeo(m_VolumenRiego, m_CaudalBombeo)

            Dim m_ratio As Double
            EjecutarEnUI(Sub()
                             RefrescarChart(resultPV, m_ConsumoBombeo)
                             RellenarGrid(resultPV, m_ConsumoBombeo, m_VolumenRiego, m_CaudalBombeo, m_TiempoBombeo)

                             TextBox1.Text = resultPV.ToText
                             txtPotParque.Text = m_peakpowerTotal.ToString("N1")
                             txtPotBombeo.Text = m_PotBombeo.ToString("N1")
                             ' Ratio of installed to pumping power, for example 180 / 26.13 =
                             ' 6.89.
                             m_ratio = Math.Round((m_peakpowerTotal / m_PotBombeo), 2)
                             lblRatio.Text = m_ratio
                         End Sub)

            ' Runs after the UI step so lblRatio already holds the new ratio; it also picks up the
            ' matrix polygon drawn while the request was pending.
            ActualizaClaseParqueSolarDesdeFormulario() 'Pasar a la clase los resultados obtenidos para cargar en la BBDD
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Needs series named Produccion, Consumo and Balance in chartPV, plus keys 1 to 12 in both
    ''' inputs; a missing key is caught and its stack trace shown. Example: 2000 kWh produced
    ''' against 2613 consumed plots a red balance point of -613.
    ''' </summary>
    Public Sub RefrescarChart(result As cPVGISResult, consumos As Dictionary(Of Integer, Double))
        Try
            Dim mes = New String() {"Ene", "Feb", "Mar", "Abr", "May", "Jun", "Jul", "Ago", "Sep", "Oct", "Nov", "Dic"}
            Dim serieProduccion As Series = chartPV.Series("Produccion")
            Dim serieConsumo As Series = chartPV.Series("Consumo")
            Dim serieBalance As Series = chartPV.Series("Balance")

            serieProduccion.Points.Clear()
            serieConsumo.Points.Clear()
            serieBalance.Points.Clear()

            Dim m_Balance As Double
            For i As Integer = 1 To 12
                Dim valProduccion As Double = result.Monthly.Item(i)
                Dim valConsumo As Double = consumos.Item(i)
                m_Balance = valProduccion - valConsumo
                serieProduccion.Points.AddXY(mes(i - 1), valProduccion)
                serieConsumo.Points.AddXY(mes(i - 1), valConsumo)
                serieBalance.Points.AddXY(mes(i - 1), m_Balance)
                If m_Balance < 0 Then
                    serieBalance.Points(serieBalance.Points.Count - 1).Color = Color.Red
                Else
                    serieBalance.Points(serieBalance.Points.Count - 1).Color = Color.Green
                End If

            Next

        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Sub

    '¿SI NO HAY NODO QUÉ?
    Private Function CalculaSupDS() As Double
        Try
            Dim tSup As Double
            Dim lstTomas As List(Of cNodos) = m_oStudyNode.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
            For Each oTom As cNodos In lstTomas
                Dim dSup As Double = oTom.dSuperficieDominada
                tSup += dSup
            Next
            Return tSup
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Writes formatted strings into rows 0 to 5. The total column sums production, consumption,
    ''' balance, per-hectare volume and hours, but averages flow over the twelve months, since flow
    ''' is a rate.
    ''' </summary>
    Private Sub RellenarGrid(result As cPVGISResult, consumoMensual As Dictionary(Of Integer, Double), VolDic As Dictionary(Of Integer, Double), QDic As Dictionary(Of Integer, Double), TDic As Dictionary(Of Integer, Double))
        Try
            '-----------------------------------------------------------------------------
            ' Sumatorios
            '-----------------------------------------------------------------------------
            Dim sumcons As Double
            Dim sumproduccion As Double
            Dim m_Balance As Double
            Dim sumVol As Double
            Dim sumQ As Double
            Dim sumT As Double
            For i As Integer = 1 To 12
                sumcons += consumoMensual(i)
                sumproduccion += result.Monthly.Item(i)
                ' With no area the volume total is reset to 0 on each month.
                If m_SupHa <> 0 Then sumVol += VolDic(i) / m_SupHa Else sumVol = 0
                sumQ += QDic(i)
                sumT += TDic(i)
            Next
            ' Example: twelve months at 50 l/s give a mean of 50, not 600.
            sumQ = sumQ / 12
            m_Balance = sumproduccion - sumcons
            '-----------------------------------------------------------------------------
            Dim idx As Integer
            idx = 0
            For i As Integer = 1 To 12
                dgvMensual.Rows(idx).Cells(i).Value = result.Monthly.Item(i).ToString("N1")
            Next
            dgvMensual.Rows(idx).Cells(13).Value = sumproduccion.ToString("N1")
            '-----------------------------------------------------------------------------

            idx = 1
            For i As Integer = 1 To 12
                dgvMensual.Rows(idx).Cells(i).Value = consumoMensual(i).ToString("N1")
            Next
            dgvMensual.Rows(idx).Cells(13).Value = sumcons.ToString("N1")
            '-----------------------------------------------------------------------------

            idx = 2
            For i As Integer = 1 To 12
                Dim valProduccion As Double = result.Monthly.Item(i)
                Dim valConsumo As Double = consumoMensual(i)
                dgvMensual.Rows(idx).Cells(i).Value = (valProduccion - valConsumo).ToString("N1")
            Next
            dgvMensual.Rows(idx).Cells(13).Value = m_Balance.ToString("N1")
            '-----------------------------------------------------------------------------

            idx = 3
            For i As Integer = 1 To 12
                Dim volume As Double = VolDic(i)
                ' Example: 18000 m3 over 30 ha shows 600 m3/ha; months with no volume show 0.
                dgvMensual.Rows(idx).Cells(i).Value = If(volume > 0, volume / m_SupHa, 0).ToString("N1")
            Next
            dgvMensual.Rows(idx).Cells(13).Value = sumVol.ToString("N1")

            '-----------------------------------------------------------------------------
            idx = 4
            For i As Integer = 1 To 12
                dgvMensual.Rows(idx).Cells(i).Value = QDic(i).ToString("N1")
            Next
            dgvMensual.Rows(idx).Cells(13).Value = sumQ.ToString("N1")

            '-----------------------------------------------------------------------------
            idx = 5
            For i As Integer = 1 To 12
                dgvMensual.Rows(idx).Cells(i).Value = TDic(i).ToString("N1")
            Next
            dgvMensual.Rows(idx).Cells(13).Value = sumT.ToString("N1")


        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Cells hold N1 text, which is parsed back in the current culture; negatives turn red and
    ''' everything else black. The label column is skipped.
    ''' </summary>
    Private Sub dgvMensual_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs) Handles dgvMensual.CellFormatting
        If e.ColumnIndex = 0 Then Exit Sub ' Excluir la columna de "Concepto"

        Dim result As Double
        If e.Value IsNot Nothing AndAlso Double.TryParse(e.Value.ToString(), result) Then
            If result < 0 Then
                e.CellStyle.ForeColor = Color.Red ' Cambiar el color del texto si es menor a 0
            Else
                e.CellStyle.ForeColor = Color.Black ' Valor por defecto
            End If
        End If
    End Sub
    ''' <summary>
    ''' Releases the shared form reference held in theParqueSolarForm and makes g_App visible again.
    ''' </summary>
    Private Sub frmParqueSolar_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        theParqueSolarForm.Dispose()
        theParqueSolarForm = Nothing
        g_App.Visible = True
    End Sub
    ''' <summary>
    ''' Enter in any listed box recalculates; SuppressKeyPress also stops the KeyPress, so the
    ''' filter never sees Enter and the box does not beep.
    ''' </summary>
    Private Sub txtLat_KeyDown(sender As Object, e As KeyEventArgs) Handles txtLat.KeyDown, txtLat.KeyDown, txtLon.KeyDown, txtPeak.KeyDown, txtPeak.KeyDown, txtLoss.KeyDown, txtLoss.KeyDown, txtAngle.KeyDown, txtAspect.KeyDown, txtL.KeyDown, txtH.KeyDown, txtNumCadenas.KeyDown, txtNumPlacasPorCadena.KeyDown, txtPasillo.KeyDown, txtDistCadenas.KeyDown, txtDistCadenas.KeyDown, txtDisPlacas.KeyDown, txtNumMatriz.KeyDown, txtDeltaEntreCadenas.KeyDown, txtQMax.KeyDown, txtPMin.KeyDown, txtEfMotor.KeyDown
        If e.KeyCode = Keys.Enter Then
            CalculaTodo(m_PtCenterClick)
            e.Handled = True  ' Evitar el sonido de Enter en el TextBox
            e.SuppressKeyPress = True
        End If
    End Sub
    ''' <summary>
    ''' Layout boxes recalculate on every keystroke once loaded, with the IsNumeric guard stopping
    ''' on partial text such as "" or "-". Boxes missing from this list, such as txtLat, txtPeak or
    ''' txtQMax, need Enter, the wheel or Button1.
    ''' </summary>
    Private Sub txtAngle_TextChanged(sender As Object, e As EventArgs) Handles txtAngle.TextChanged, txtH.TextChanged, txtH.TextChanged, txtL.TextChanged, txtNumCadenas.TextChanged, txtNumMatriz.TextChanged, txtNumPlacasPorCadena.TextChanged, txtPasillo.TextChanged, txtDistCadenas.TextChanged, txtDisPlacas.TextChanged, txtDeltaEntreCadenas.TextChanged, txtEfMotor.TextChanged
        If bForHasCompletelyLoaded Then CalculaTodo(m_PtCenterClick)
    End Sub
    ''' <summary>
    ''' Selecting a node sets the study node and recalculates design flows on its child arcs before
    ''' the maximum monthly flow is read from them. It then fills head, maximum flow (one decimal)
    ''' and area (two decimals), and finishes with a full recalculation.
    ''' </summary>
    Private Sub cbxNode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxNode.SelectedIndexChanged
        m_oStudyNode = CType(cbxNode.SelectedItem, cNodos)
        Dim m_QMax As Double
        For Each oArc As cArcos In m_oStudyNode.lArcsFills
            m_oProjecte.Calcular2_ArcoQDiseno(oArc, -1)
        Next
        txtPMin.Text = m_oStudyNode.PMin
        m_oParqueSolar.HMano = txtPMin.Text
        m_QMax = CalcuaQMaxBombeo()
        txtQMax.Text = Math.Round(m_QMax, 1)
        ' Example: 300000 m2 of dominated area gives 30 ha.
        m_SupHa = CalculaSupDS() / 10000 ' opcion de salida en Ha
        txtSup.Text = Math.Round(m_SupHa, 2)
        CalculaTodo(m_PtCenterClick)
    End Sub


    ''' <summary>
    ''' Saves m_oParqueSolar as last copied; no recalculation runs first.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        m_oParqueSolar.SaveParqueSolar()
    End Sub
    ''' <summary>
    ''' Monthly irrigation volume in m3: for each downstream TOM node, the month's allocation times
    ''' its area in hectares. Example: 600 m3/ha over 30 ha gives 18000 m3. All twelve keys are
    ''' preset to 0, so callers can index 1 to 12 even without a node.
    ''' </summary>
    Private Function CalculaVolumenesRiego() As Dictionary(Of Integer, Double)
        Try
            Dim dicVolumen As New Dictionary(Of Integer, Double)
            For i As Integer = 1 To 12
                dicVolumen(i) = 0
            Next
            If m_oStudyNode Is Nothing Then Return dicVolumen

            Dim lstTomados As List(Of cNodos) = m_oStudyNode.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
            Dim tSup As Double = 0
            For Each oTom As cNodos In lstTomados
                Dim oPatroRie As cPatronesReg = oTom.oPatroReg
                For i As Integer = 1 To 12
                    Dim oDota As cDotaciones = oPatroRie.oDotacio
                    Dim dVolMes As Double
                    Dim dotmes As Double = oDota.GetDotMes(i)
                    Dim dSupHa As Double = oTom.dSuperficieDominada / 10000
                    dVolMes = dotmes * dSupHa    'dVolMes en m3
                    dicVolumen(i) += dVolMes
                Next
            Next
            Return dicVolumen
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try

    End Function


    ''' <summary>
    ''' Monthly pumping hours: volume divided by flow converted to m3/h; months with zero flow get 0
    ''' hours instead of a division.
    ''' </summary>
    Private Function CalculaTiemposBombeo(dicVolumenRiego As Dictionary(Of Integer, Double), CaudalesRiego As Dictionary(Of Integer, Double))
        Dim dicTBombeo As New Dictionary(Of Integer, Double)
        For i As Integer = 1 To 12
            dicTBombeo(i) = 0
        Next
        If m_oStudyNode Is Nothing Then Return dicTBombeo
        For i As Integer = 1 To 12
            Dim dVolumen As Double = dicVolumenRiego(i)
            ' l/s to m3/h: 50 l/s gives 180 m3/h.
            Dim dCaudal As Double = CaudalesRiego(i) / 1000 * 3600
            Dim dTiempoRiego As Double = If(dCaudal > 0, dVolumen / dCaudal, 0)
            dicTBombeo(i) = dTiempoRiego
        Next
        Return dicTBombeo
    End Function
    ''' <summary>
    ''' For each month, sums the design flow of the study node's child arcs and keeps the largest
    ''' sum. Without a node, or if no month is above zero, it returns 0.
    ''' </summary>
    Private Function CalcuaQMaxBombeo() As Double
        Dim m_QMaxDic As New Dictionary(Of Integer, Double)
        Dim m_QMax As Double

        If m_oStudyNode Is Nothing Then Return 0
        Dim arcs As List(Of cArcos) = m_oStudyNode.lArcsFills
        For i As Integer = 1 To 12
            Dim Q As Double = arcs.Sum(Function(a) a.lParamClementMensuals.Item(i).dQ_Disseny)
            m_QMaxDic(i) = Q
            If Q > m_QMax Then m_QMax = Q
        Next
        Return m_QMax
    End Function

    ''' <summary>
    ''' When unchecked every month gets QMax (for example 50 l/s all year); when checked each month
    ''' gets that month's summed design flow of the child arcs.
    ''' </summary>
    Private Function CalculaCaudelsBombeo(QMax As Double, Optional bUsarQClemMensual As Boolean = False) As Object
        Dim dicQ As New Dictionary(Of Integer, Double)
        Dim arcs As List(Of cArcos)
        For i As Integer = 1 To 12
            dicQ(i) = 0
        Next

        If m_oStudyNode Is Nothing Then Return dicQ

        arcs = m_oStudyNode.lArcsFills

        If bUsarQClemMensual = False Then
            Dim cQMAX As Double = QMax
            For i As Integer = 1 To 12
                dicQ(i) = cQMAX
            Next
        Else
            For i As Integer = 1 To 12
                Dim Q_bomb As Double = arcs.Sum(Function(a) a.lParamClementMensuals.Item(i).dQ_Disseny)
                dicQ(i) = Q_bomb
            Next
        End If

        Return dicQ

    End Function


    ''' <summary>
    ''' Monthly energy = power x hours, where power = 9.8 x Q(l/s) x head / 1000 / efficiency in kW.
    ''' PotMax is raised to the largest monthly power, so the caller must start it below any
    ''' expected value. Without a study node every month stays 0.
    ''' </summary>
    Private Function CalculaConsumoInyecciondirecta(HMano As Double, EfMotor As Double, VolDic As Dictionary(Of Integer, Double), QDic As Dictionary(Of Integer, Double), ByRef PotMax As Double) As Dictionary(Of Integer, Double)
        Try
            Dim dicConsumoDirecto As New Dictionary(Of Integer, Double)

            For i As Integer = 1 To 12
                dicConsumoDirecto(i) = 0
            Next

            '-----------------------------------------------------------------------------
            ' CALCULO PARA CADA MES
            ' Eléctrica bombeo = 9.8 * Caudal * Altura / 1000(Paso a KW) / η
            '-----------------------------------------------------------------------------
            If m_oStudyNode IsNot Nothing Then
                For i As Integer = 1 To 12
                    Dim potMensual As Double = 9.8 * QDic(i) * HMano / 1000 / EfMotor
                    Dim consumo As Double

                    Dim volumen As Double = VolDic(i)
                    Dim dcaudal As Double = QDic(i) / 1000 * 3600                 'dcaudal de l/s a m3/h
                    ' Zero flow gives zero hours and so zero energy, avoiding a division by zero.
                    Dim tiempoRiego As Double = If(dcaudal > 0, volumen / dcaudal, 0)
                    consumo = potMensual * tiempoRiego
                    dicConsumoDirecto(i) = consumo
                    If potMensual > PotMax Then PotMax = potMensual

                Next
            End If
            Return dicConsumoDirecto
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Reloads m_oProjecte for the selected simulation and resets m_oStudyNode from cbxNode, then
    ''' adds each downstream TOM node's monthly allocation times area into dicConsumo; Q_bomb sums
    ''' TUB_Q of the child arcs.
    ''' </summary>
    Private Function CalculaConsumoBalsa_pendiente() As Dictionary(Of Integer, Double)
        Try
            Dim dicConsumo As New Dictionary(Of Integer, Double)
            Dim strSimulationName As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, False)
            m_oProjecte = New cProjecte(g_oGlobals.sConnString, strSimulationName, g_oGlobals, 1, True, False, False, True, False, Nothing, False, False)

            m_oStudyNode = cbxNode.SelectedItem

            'obtenmos el patrón de riego mensual
            For i As Integer = 1 To 12

            Next
            'lo tenemos de momento no usamos estos consumos segun clemente

            If m_oStudyNode IsNot Nothing Then

                Dim arcs As List(Of cArcos) = m_oStudyNode.lArcsFills
                Dim Q_bomb As Double = arcs.Sum(Function(a) a.TUB_Q)

                Dim Lista_NodosTom As List(Of cNodos) = m_oStudyNode.lNodosAvall.FindAll(Function(w) w.TIPUS = "TOM")
                Dim tSup As Double = 0
                For Each oTom As cNodos In Lista_NodosTom
                    Dim oPatroRie As cPatronesReg = oTom.oPatroReg
                    For i As Integer = 1 To 12
                        Dim oDota As cDotaciones = oPatroRie.oDotacio
                        Dim dumaneta As Double = oDota.GetDotMes(i) * (oTom.dSuperficieDominada / 10000)    'dotació en m3/ha
                        dicConsumo(i) += dumaneta
                    Next
                Next


            End If
        Catch ex As Exception
            MsgBox(ex.StackTrace)
        End Try
    End Function
    ''' <summary>
    ''' Lengths in m_oParqueSolar are in millimetres and are divided by 1000, and map coordinates
    ''' are used as metres. Nothing is drawn, and old graphics stay, while the center is Nothing or
    ''' either total dimension is not above zero.
    ''' </summary>
    Private Sub DibujarParqueSolar(oPS As cParqueSolar, ptcentro As IPoint)
        Dim m_pApp As IApplication = g_oGlobalsArcGis.oMxApp
        Dim m_pMxDoc As IMxDocument = m_pApp.Document
        Dim m_pVie As IActiveView = m_pMxDoc.ActiveView
        Dim GConts As IGraphicsContainer = m_pVie.GraphicsContainer

        Dim m_H As Double = oPS.HTot / 1000
        Dim m_L As Double = oPS.LTot / 1000
        Dim m_azimuth As Double = oPS.azimuth

        'dibuja el rectangulo que representa la parcela

        Dim pt As IPoint
        pt = ptcentro
        If pt Is Nothing Then Exit Sub

        Dim width As Double = oPS.Entrepasillo / 1000
        Dim oTopo As ITopologicalOperator
        If m_H > 0 AndAlso m_L > 0 Then
            ' Outer outline: total length and height each grown by one corridor width, rotated
            ' about the center by the azimuth.
            Dim rect As IPolygon = CrearRectanguloRotado(pt, m_L + width, m_H + width, m_azimuth)

            m_polyParque = rect
            'LANZAMOS FUNCIÓN PARA CALCULAR LA MATRIZ DE RECTÁNGULO QUE NOS DEBERÁ SALIR
            'EN FUNCIÓN DE LOS PARÁMETROS EXISTENTES DE LA PLACA Y PARQUE
            Dim bCalcularMatriz As Boolean = True
            If bCalcularMatriz Then
                With oPS
                    '----------------------------------------------------
                    '1- calculamos el valor de cada placa para hacernos una idea de lo largo que sera la cadena (Lplaca*nplacacadena + espacio_cadena)
                    '2- hacemos lo mismo para el ancho (Aplaca*nplacacadenas + espacio_placa)
                    Dim LplacaM As Double = .LPlaca / 1000
                    Dim EntrePlacaM As Double = .EntrePlacas / 1000
                    ' Example: 20 panels of 2 m with 0.02 m gaps give 40 + 0.38 = 40.38 m.
                    Dim LCadena As Double = (LplacaM * .NumPlacasCadena) + (EntrePlacaM * (.NumPlacasCadena - 1))
                    Dim HPlacaPlantaM As Double = .HPlacaPlanta / 1000
                    Dim EntreCadenaM As Double = .EntreCadenas / 1000
                    ' Block depth uses the plan height of a tilted panel and EntreCadenas, which
                    ' ActualizaClaseParqueSolarDesdeFormulario fills from txtdMin.
                    Dim HMatriz As Double = (HPlacaPlantaM * .NumCadenas) + (EntreCadenaM * (.NumCadenas - 1))

                    Dim EntrepasilloM As Double = .Entrepasillo / 1000
                    Dim Delta0 As Double
                    Dim Delta1 As Double
                    Dim DeltaTotal As Double
                    'ANOTAMOS LAS COORDENADAS DE X (YA QUE HORIZONTALMENTE SOLO HAY UN PASILLO)
                    If .NumMatriz Mod 2 = 0 Then
                        ' Both branches equal (NumMatriz - 1) / 2 x (LCadena + corridor), the
                        ' distance from the middle to the first block center. Example: 2 blocks of
                        ' 10 m with a 2 m corridor give 1 + 5 = 6; 3 blocks give 2 + 10 = 12, so
                        ' centers sit at -12, 0 and +12.
                        Delta0 = (EntrepasilloM * (.NumMatriz / 2)) - (EntrepasilloM / 2)
                        Delta1 = ((.NumMatriz / 2) * LCadena) - (LCadena / 2)
                    Else
                        Delta0 = ((.NumMatriz - 1) / 2) * EntrepasilloM
                        Delta1 = (.NumMatriz / 2) * LCadena - LCadena / 2
                    End If

                    DeltaTotal = Delta0 + Delta1

                    Dim dX As Double = LCadena + EntrepasilloM
                    Dim initx As Double = ptcentro.X - DeltaTotal
                    Dim inity As Double = ptcentro.Y

                    Dim m_polyMatrizLocal As IPolygon = New Polygon
                    m_polyMatrizLocal.SpatialReference = ptcentro.SpatialReference
                    Dim pgeomcol As IGeometryCollection = m_polyMatrizLocal

                    For i As Integer = 1 To .NumMatriz
                        ' Each block center is first placed on the unrotated row, then turned
                        ' about the field center, and the block is turned by the same angle, so
                        ' the whole layout rotates rigidly.
                        Dim aux1 As List(Of Double) = RotarPuntoSobrePivotCenter(initx, inity, pt.X, pt.Y, oPS.azimuth)
                        Dim rectmatriz As IPolygon = CrearRectanguloRotado(aux1(0), aux1(1), LCadena, HMatriz, oPS.azimuth)
                        Dim rectmatrizcol As IGeometryCollection = rectmatriz
                        ' Only the ring is taken, so the blocks end up as parts of one polygon
                        ' that carries the center's spatial reference.
                        Dim ring As IRing = rectmatrizcol.Geometry(0)
                        pgeomcol.AddGeometry(ring)
                        initx += dX
                    Next
                    '---------------------------------------------
                    m_polyMatriz = m_polyMatrizLocal
                End With
            End If

            oTopo = m_polyMatriz
            ' Simplify makes the multi-ring polygon topologically consistent, fixing ring
            ' orientation and merging overlapping blocks.
            oTopo.Simplify()
            'si existe el elemento, lo eliminamos

            If ElementExiste(GConts, Me.m_ParqueElement) Then
                If m_ParqueElement IsNot Nothing Then GConts.DeleteElement(m_ParqueElement)
            End If
            If m_TextoParque IsNot Nothing Then
                If ElementExiste(GConts, Me.m_TextoParque) Then
                    GConts.DeleteElement(m_TextoParque)
                End If
            End If
            If ElementExiste(GConts, Me.m_MatrizElement) Then
                If m_MatrizElement IsNot Nothing Then GConts.DeleteElement(m_MatrizElement)
            End If
            Dim mp1 As IElement
            Dim mp2 As IElement
            ' The element read back from mp1 is kept so the next draw can delete it.
            AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, m_polyMatriz, System.Drawing.Color.Blue, System.Drawing.Color.Blue, mp1, mp2, "", True, 6, 1)
            m_MatrizElement = mp1
            Dim p1_1 As IElement
            Dim p2_2 As IElement
            ' Label area is total length times total height in metres, without the corridor
            ' margin. Example: 40.38 x 20 gives 807.6 m².
            AddGraphicToMap(g_oGlobalsArcGis.oMxDoc.FocusMap, m_polyParque, System.Drawing.Color.Red, System.Drawing.Color.Red, p1_1, p2_2, (m_H * m_L).ToString("N1") & " m²", True, 6, 2)
            m_ParqueElement = p1_1
            m_TextoParque = p2_2

            ' Repaints only the graphics phase of the view.
            m_pVie.PartialRefresh(ESRI.ArcGIS.Carto.esriViewDrawPhase.esriViewGraphics, Nothing, Nothing)

        End If


    End Sub
    ''' <summary>
    ''' Derives panel plan height, the minimum row spacing that keeps winter shadows off the next
    ''' row, and total field length and height, writing them to the derived boxes. Any box that
    ''' fails to parse ends the method early, leaving later derived boxes as they were.
    ''' </summary>
    Private Sub CalculaDimensionesPlataSolar()
        '-----------------------------------------------------------------------------
        '  PLACAS FOTOVOLTAICAS FIJAS
        '-----------------------------------------------------------------------------
        '2- DIMENSIONES PLACAS SEGÚN INCLINACIÓN y ORIENTACIÓN 
        '   hipotenusa = Raiz(H^2 + L^2)
        '   Angulo α = Acos(H/hipotenusa)
        '   H sombra = cos(α+β)*hipotenusa
        '   Lo mismo con L sombra giro (90-β)
        '   L sombra = cos(90-β-α)*hipotenusa

        '-----------------------------------------------------------------------------
        '  COLUMNAS
        '-----------------------------------------------------------------------------
        '2- DIMENSIONES COLUMNAS
        '   L Columnas = Altura - Hplaca 

        Dim dAng As Double
        If Not Double.TryParse(txtAngle.Text, dAng) Then Return
        Dim dH As Double  'metros 'd obtenerlo
        If Not Double.TryParse(txtH.Text, dH) Then Return
        Dim dLat As Double
        If Not Double.TryParse(txtLat.Text, dLat) Then Return
        Dim dDelta As Double
        If Not Double.TryParse(txtDeltaEntreCadenas.Text, dDelta) Then Return


        'ya no depende del ángulo del sol(latitud)
        Dim dHPlacaInclinada As Double = dH * (Math.Cos(dAng * Math.PI / 180))
        'calculamos el delta de H de la placa inclinada
        Dim dHDesvio As Double = dH * (Math.Sin(dAng * Math.PI / 180))


        '2- DISTANCIA ENTRE COLUMNAS
        '   dmin = hSombra / tan z

        '2')Calculo angulo  alfa 
        '   α = 66,5 - latitud
        Dim alfa As Double = 66.5 - dLat
        '3') conversion a radianes
        '   z = (Pi * α)/180
        Dim z As Double = alfa * Math.PI / 180

        '4')se calcula el delta mínimo para que haya el suficiente espacio para que no 
        'Atención a los decimales de las operaciones un error lo puede desvirtuar
        'la sombra proyectada solo se calculará en el solsticio de invierno (el peor caso)
        Dim dMin As Double = dHDesvio / Math.Tan(z)
        ' Example: a 2000 mm panel at 30 degrees rises 1000 mm; at latitude 40 the sun angle is
        ' 26.5 degrees, tan about 0.4986, so dMin is about 2006 mm and the plan height about 1732
        ' mm.
        txtdMin.Text = (Math.Round(dMin, 0).ToString)
        txtHPlanta.Text = (Math.Round(dHPlacaInclinada, 0).ToString)

        '*** PARA QUE SE SINCRONICEN las distancias entre cadenas
        If CheckBox1.Checked Then txtDistCadenas.Text = (dMin + dDelta).ToString("0.0")


        Dim dL As Double
        If Not Double.TryParse(txtL.Text, dL) Then Return
        Dim np As Double
        If Not Double.TryParse(txtNumPlacasPorCadena.Text, np) Then Return
        Dim nc As Double
        If Not Double.TryParse(txtNumCadenas.Text, nc) Then Return
        Dim dp As Double
        If Not Double.TryParse(txtDisPlacas.Text, dp) Then Return
        Dim dc As Double
        If Not Double.TryParse(txtDistCadenas.Text, dc) Then Return
        Dim dpa As Double
        If Not Double.TryParse(txtPasillo.Text, dpa) Then Return
        Dim nm As Double
        If Not Double.TryParse(txtNumMatriz.Text, nm) Then Return


        'Largo total
        'dLtot= Lplaca*np+dp*(np-1)
        'Alturatotalcadena
        Dim LTot As Double = ((dL * np + (dp * (np - 1))) * nm) + dpa * (nm - 1)
        ' Uses the unrounded plan height and txtDistCadenas, so with CheckBox1 unchecked the
        ' user's own row spacing sets the height.
        Dim hc As Double = ((dHPlacaInclinada * nc) + (dc * (nc - 1)))

        txtLTot.Text = LTot.ToString("N1")
        txtHTot.Text = hc.ToString("N1")

    End Sub
    ''' <summary>
    ''' Devuelve el polígono correspondiente a crear un rectángulo rotado en pantalla, utilizando coordenadas verdaderas y un ancho métrico verdadero
    ''' </summary>
    ''' <param name="x"></param>
    ''' <param name="y"></param>
    ''' <param name="ancho"></param>
    ''' <param name="alto"></param>
    ''' <param name="azimuth"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function CrearRectanguloRotado(x As Double, y As Double, ancho As Double, alto As Double, azimuth As Double) As IPolygon
        Dim pnewPoint As IPoint = New ESRI.ArcGIS.Geometry.Point
        pnewPoint.PutCoords(x, y)
        Dim rect As IPolygon = Me.CrearRectanguloRotado(pnewPoint, ancho, alto, azimuth)
        Return rect
    End Function
    ''' <summary>
    ''' Builds an axis-aligned rectangle centered on the point, then turns it about that center.
    ''' Example: width 10 and height 4 at (0,0) give corners (-5,-2), (5,-2), (5,2), (-5,2) before
    ''' rotation.
    ''' </summary>
    Private Function CrearRectanguloRotado(ByVal center As ESRI.ArcGIS.Geometry.IPoint _
   , ByVal ancho As Double _
   , ByVal alto As Double _
   , ByVal azimuth As Double _
    ) As IPolygon
        'Coge las coordenadas del centro
        Dim spatialRef As ISpatialReference = center.SpatialReference
        Dim halfWidth As Double = ancho / 2
        Dim halfHeight As Double = alto / 2
        'calcula las coordendas de los 4 puntos que cofiguran el rectangulo
        Dim corner1 As New PointClass() : corner1.PutCoords(center.X - halfWidth, center.Y - halfHeight)
        Dim corner2 As New PointClass() : corner2.PutCoords(center.X + halfWidth, center.Y - halfHeight)
        Dim corner3 As New PointClass() : corner3.PutCoords(center.X + halfWidth, center.Y + halfHeight)
        Dim corner4 As New PointClass() : corner4.PutCoords(center.X - halfWidth, center.Y + halfHeight)
        corner1.SpatialReference = spatialRef
        corner2.SpatialReference = spatialRef
        corner3.SpatialReference = spatialRef
        corner4.SpatialReference = spatialRef
        'Añade los 4 puntos a una poligonal
        Dim shell As IRing = New Ring()
        Dim shellpc As IPointCollection = shell
        ' The first corner is added again so the ring closes on itself; Close keeps it closed.
        shellpc.AddPoint(corner1) : shellpc.AddPoint(corner2) : shellpc.AddPoint(corner3) : shellpc.AddPoint(corner4) : shellpc.AddPoint(corner1)
        shell.Close()
        Dim rect As IPolygon = New Polygon()
        rect.SpatialReference = spatialRef
        Dim polygonGC As IGeometryCollection = rect
        polygonGC.AddGeometry(shell)

        'Calcula el azimuth, los angulos deben venir en radianes
        Dim myAzimuth As Double = -(azimuth * Math.PI / 180)


        Dim myTransform2D As ITransform2D = rect
        myTransform2D.Rotate(center, myAzimuth)

        Return rect
    End Function

    ''' <summary>
    ''' Standard 2D rotation about the pivot with the negated angle, matching the rectangle
    ''' rotation. Example: (10,0) about (0,0) by 90 degrees gives (0,-10), a clockwise turn. Returns
    ''' X then Y.
    ''' </summary>
    Private Function RotarPuntoSobrePivotCenter(x As Double, y As Double, cpivotx As Double, cpivoty As Double, anguloGrados As Double) As List(Of Double)
        Dim myAzimuth As Double = -anguloGrados * Math.PI / 180
        'calculamos el delta de x
        Dim deltaX As Double = x - cpivotx
        Dim deltaY As Double = y - cpivoty
        ' Debido a que tenemos: x′=x−xc ; y′=y−yc,  
        Dim rotatedX As Double = deltaX * Math.Cos(myAzimuth) - deltaY * Math.Sin(myAzimuth)
        Dim rotatedY As Double = deltaX * Math.Sin(myAzimuth) + deltaY * Math.Cos(myAzimuth)
        'Sin que xc, yc pueda ser el centro
        Dim xNew As Double = cpivotx + rotatedX
        Dim yNew As Double = cpivoty + rotatedY
        Dim lTpos As New List(Of Double)
        lTpos.Add(xNew)
        lTpos.Add(yNew)
        Return lTpos

    End Function

    ''' <summary>
    ''' Walks the whole container and compares by reference; a Nothing element is never found, so
    ''' the result is False. Reset is needed because Next continues from wherever a previous
    ''' enumeration stopped.
    ''' </summary>
    Private Function ElementExiste(container As IGraphicsContainer, elem As IElement) As Boolean
        container.Reset()
        Dim Ielem As IElement = container.Next()
        Do While Not Ielem Is Nothing
            If (Ielem Is elem) Then
                Return True
            End If
            Ielem = container.Next()
        Loop
        Return False
    End Function

    ''' <summary>
    ''' Switching between constant and monthly flows recalculates once the form has loaded.
    ''' </summary>
    Private Sub chkUseQMes_CheckedChanged(sender As Object, e As EventArgs) Handles chkUseQMes.CheckedChanged
        If bForHasCompletelyLoaded Then CalculaTodo(m_PtCenterClick)
    End Sub


End Class
