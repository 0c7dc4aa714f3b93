<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmParqueSolar
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series3 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtLat = New System.Windows.Forms.TextBox()
        Me.txtLon = New System.Windows.Forms.TextBox()
        Me.txtPeak = New System.Windows.Forms.TextBox()
        Me.txtLoss = New System.Windows.Forms.TextBox()
        Me.txtAngle = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAspect = New System.Windows.Forms.TextBox()
        Me.dgvMensual = New System.Windows.Forms.DataGridView()
        Me.M0 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.M12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chartPV = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtHPlanta = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtDeltaEntreCadenas = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtEfMotor = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtNumMatriz = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPasillo = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtdMin = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtNumCadenas = New System.Windows.Forms.TextBox()
        Me.txtDistCadenas = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtNumPlacasPorCadena = New System.Windows.Forms.TextBox()
        Me.txtDisPlacas = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtLTot = New System.Windows.Forms.TextBox()
        Me.txtHTot = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkUseQMes = New System.Windows.Forms.CheckBox()
        Me.txtSup = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.cbxNode = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtQMax = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtPMin = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtPotParque = New System.Windows.Forms.TextBox()
        Me.txtPotBombeo = New System.Windows.Forms.TextBox()
        Me.lblRatio = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        CType(Me.dgvMensual, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chartPV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.Location = New System.Drawing.Point(1107, 663)
        Me.Button1.Margin = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(115, 52)
        Me.Button1.TabIndex = 14
        Me.Button1.Text = "Calcular"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtLat
        '
        Me.txtLat.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLat.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLat.Location = New System.Drawing.Point(1076, 372)
        Me.txtLat.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtLat.Name = "txtLat"
        Me.txtLat.Size = New System.Drawing.Size(59, 20)
        Me.txtLat.TabIndex = 1
        Me.txtLat.Text = "41,625"
        Me.txtLat.Visible = False
        '
        'txtLon
        '
        Me.txtLon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLon.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLon.Location = New System.Drawing.Point(1076, 396)
        Me.txtLon.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtLon.Name = "txtLon"
        Me.txtLon.Size = New System.Drawing.Size(59, 20)
        Me.txtLon.TabIndex = 2
        Me.txtLon.Text = "1,117"
        Me.txtLon.Visible = False
        '
        'txtPeak
        '
        Me.txtPeak.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPeak.Location = New System.Drawing.Point(131, 85)
        Me.txtPeak.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtPeak.Name = "txtPeak"
        Me.txtPeak.Size = New System.Drawing.Size(36, 20)
        Me.txtPeak.TabIndex = 6
        Me.txtPeak.Text = "450"
        '
        'txtLoss
        '
        Me.txtLoss.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLoss.Location = New System.Drawing.Point(256, 85)
        Me.txtLoss.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtLoss.Name = "txtLoss"
        Me.txtLoss.Size = New System.Drawing.Size(29, 20)
        Me.txtLoss.TabIndex = 7
        Me.txtLoss.Text = "14"
        '
        'txtAngle
        '
        Me.txtAngle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAngle.Location = New System.Drawing.Point(378, 33)
        Me.txtAngle.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(29, 20)
        Me.txtAngle.TabIndex = 3
        Me.txtAngle.Text = "0"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(1039, 375)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(25, 14)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Lat:"
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(1039, 399)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 14)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Lon:"
        Me.Label2.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(8, 88)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(115, 14)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Potencia Pico (WPico):"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(300, 36)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(75, 14)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Inclinación (°):"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(22, 62)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(74, 14)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Orient. (°Sur):"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(175, 88)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(73, 14)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Perdidas (%):"
        '
        'txtAspect
        '
        Me.txtAspect.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtAspect.Location = New System.Drawing.Point(100, 59)
        Me.txtAspect.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtAspect.Name = "txtAspect"
        Me.txtAspect.Size = New System.Drawing.Size(29, 20)
        Me.txtAspect.TabIndex = 5
        Me.txtAspect.Text = "0"
        '
        'dgvMensual
        '
        Me.dgvMensual.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvMensual.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvMensual.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvMensual.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.M0, Me.Column2, Me.M2, Me.M3, Me.M4, Me.M5, Me.M6, Me.M7, Me.M8, Me.M9, Me.M10, Me.M11, Me.M12})
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgvMensual.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgvMensual.Location = New System.Drawing.Point(13, 134)
        Me.dgvMensual.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.dgvMensual.Name = "dgvMensual"
        Me.dgvMensual.RowHeadersWidth = 51
        Me.dgvMensual.Size = New System.Drawing.Size(927, 220)
        Me.dgvMensual.TabIndex = 13
        '
        'M0
        '
        Me.M0.HeaderText = "Concepto"
        Me.M0.MinimumWidth = 6
        Me.M0.Name = "M0"
        '
        'Column2
        '
        Me.Column2.HeaderText = "Enero"
        Me.Column2.MinimumWidth = 6
        Me.Column2.Name = "Column2"
        '
        'M2
        '
        Me.M2.HeaderText = "Febrero"
        Me.M2.MinimumWidth = 6
        Me.M2.Name = "M2"
        '
        'M3
        '
        Me.M3.HeaderText = "Marzo"
        Me.M3.MinimumWidth = 6
        Me.M3.Name = "M3"
        '
        'M4
        '
        Me.M4.HeaderText = "Abril"
        Me.M4.MinimumWidth = 6
        Me.M4.Name = "M4"
        '
        'M5
        '
        Me.M5.HeaderText = "Mayo"
        Me.M5.MinimumWidth = 6
        Me.M5.Name = "M5"
        '
        'M6
        '
        Me.M6.HeaderText = "Junio"
        Me.M6.MinimumWidth = 6
        Me.M6.Name = "M6"
        '
        'M7
        '
        Me.M7.HeaderText = "Julio"
        Me.M7.MinimumWidth = 6
        Me.M7.Name = "M7"
        '
        'M8
        '
        Me.M8.HeaderText = "Agosto"
        Me.M8.MinimumWidth = 6
        Me.M8.Name = "M8"
        '
        'M9
        '
        Me.M9.HeaderText = "Septiembre"
        Me.M9.MinimumWidth = 6
        Me.M9.Name = "M9"
        '
        'M10
        '
        Me.M10.HeaderText = "Octubre"
        Me.M10.MinimumWidth = 6
        Me.M10.Name = "M10"
        '
        'M11
        '
        Me.M11.HeaderText = "Noviembre"
        Me.M11.MinimumWidth = 6
        Me.M11.Name = "M11"
        '
        'M12
        '
        Me.M12.HeaderText = "Diciembre"
        Me.M12.MinimumWidth = 6
        Me.M12.Name = "M12"
        '
        'chartPV
        '
        Me.chartPV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chartPV.BackColor = System.Drawing.SystemColors.Control
        ChartArea1.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisX.LabelAutoFitStyle = System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.DecreaseFont Or System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.LabelsAngleStep30 Or System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.LabelsAngleStep45 Or System.Windows.Forms.DataVisualization.Charting.LabelAutoFitStyles.WordWrap
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisX.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonFace
        ChartArea1.AxisX.MinorTickMark.Enabled = True
        ChartArea1.AxisX.MinorTickMark.Interval = 1.0R
        ChartArea1.AxisX.MinorTickMark.LineColor = System.Drawing.Color.Transparent
        ChartArea1.AxisX.Title = "Mes"
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea1.AxisY.IsLabelAutoFit = False
        ChartArea1.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY.MinorGrid.Enabled = True
        ChartArea1.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonFace
        ChartArea1.AxisY.Title = "kWh"
        ChartArea1.AxisY2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea1.CursorX.AutoScroll = False
        ChartArea1.Name = "Area1"
        ChartArea1.ShadowOffset = 5
        Me.chartPV.ChartAreas.Add(ChartArea1)
        Me.chartPV.Cursor = System.Windows.Forms.Cursors.Cross
        Legend1.Alignment = System.Drawing.StringAlignment.Center
        Legend1.DockedToChartArea = "Area1"
        Legend1.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend1.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Legend1.IsDockedInsideChartArea = False
        Legend1.IsTextAutoFit = False
        Legend1.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Row
        Legend1.Name = "Legend2"
        Legend1.TitleFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chartPV.Legends.Add(Legend1)
        Me.chartPV.Location = New System.Drawing.Point(14, 359)
        Me.chartPV.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.chartPV.Name = "chartPV"
        Me.chartPV.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Pastel
        Me.chartPV.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.LightCoral, System.Drawing.Color.Red, System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))}
        Series1.ChartArea = "Area1"
        Series1.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series1.LabelToolTip = "#VAL"
        Series1.Legend = "Legend2"
        Series1.Name = "Balance"
        Series2.BorderWidth = 2
        Series2.ChartArea = "Area1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series2.Color = System.Drawing.Color.Salmon
        Series2.Font = New System.Drawing.Font("Arial", 6.0!)
        Series2.LabelToolTip = "#VAL"
        Series2.Legend = "Legend2"
        Series2.Name = "Produccion"
        Series2.SmartLabelStyle.AllowOutsidePlotArea = System.Windows.Forms.DataVisualization.Charting.LabelOutsidePlotAreaStyle.No
        Series3.BorderWidth = 2
        Series3.ChartArea = "Area1"
        Series3.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series3.Color = System.Drawing.Color.DarkSeaGreen
        Series3.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series3.LabelToolTip = "#VAL"
        Series3.Legend = "Legend2"
        Series3.Name = "Consumo"
        Me.chartPV.Series.Add(Series1)
        Me.chartPV.Series.Add(Series2)
        Me.chartPV.Series.Add(Series3)
        Me.chartPV.Size = New System.Drawing.Size(926, 349)
        Me.chartPV.TabIndex = 25
        Me.chartPV.Text = "Chart1"
        '
        'txtL
        '
        Me.txtL.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtL.Location = New System.Drawing.Point(240, 33)
        Me.txtL.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtL.Name = "txtL"
        Me.txtL.Size = New System.Drawing.Size(52, 20)
        Me.txtL.TabIndex = 2
        Me.txtL.Text = "1000"
        '
        'txtH
        '
        Me.txtH.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtH.Location = New System.Drawing.Point(100, 33)
        Me.txtH.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtH.Name = "txtH"
        Me.txtH.Size = New System.Drawing.Size(52, 20)
        Me.txtH.TabIndex = 1
        Me.txtH.Text = "2000"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtHPlanta)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.txtDeltaEntreCadenas)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.txtAngle)
        Me.GroupBox1.Controls.Add(Me.txtH)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.txtLoss)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtPeak)
        Me.GroupBox1.Controls.Add(Me.txtL)
        Me.GroupBox1.Controls.Add(Me.txtAspect)
        Me.GroupBox1.Location = New System.Drawing.Point(14, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(415, 117)
        Me.GroupBox1.TabIndex = 33
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Placas"
        '
        'txtHPlanta
        '
        Me.txtHPlanta.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.txtHPlanta.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHPlanta.Location = New System.Drawing.Point(154, 33)
        Me.txtHPlanta.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtHPlanta.Name = "txtHPlanta"
        Me.txtHPlanta.ReadOnly = True
        Me.txtHPlanta.Size = New System.Drawing.Size(52, 20)
        Me.txtHPlanta.TabIndex = 43
        Me.txtHPlanta.Text = "2000"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(156, 16)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(46, 14)
        Me.Label17.TabIndex = 42
        Me.Label17.Text = "H Planta"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(214, 36)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(25, 14)
        Me.Label13.TabIndex = 40
        Me.Label13.Text = "x L:"
        '
        'txtDeltaEntreCadenas
        '
        Me.txtDeltaEntreCadenas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDeltaEntreCadenas.Location = New System.Drawing.Point(378, 59)
        Me.txtDeltaEntreCadenas.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtDeltaEntreCadenas.Name = "txtDeltaEntreCadenas"
        Me.txtDeltaEntreCadenas.Size = New System.Drawing.Size(29, 20)
        Me.txtDeltaEntreCadenas.TabIndex = 4
        Me.txtDeltaEntreCadenas.Text = "0"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Location = New System.Drawing.Point(169, 61)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(202, 18)
        Me.CheckBox1.TabIndex = 38
        Me.CheckBox1.Text = "Sincroniza distancia enre cadenas +"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(9, 36)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(90, 14)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Dimensiones:   H:"
        '
        'txtEfMotor
        '
        Me.txtEfMotor.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtEfMotor.Location = New System.Drawing.Point(338, 49)
        Me.txtEfMotor.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtEfMotor.Name = "txtEfMotor"
        Me.txtEfMotor.Size = New System.Drawing.Size(36, 20)
        Me.txtEfMotor.TabIndex = 44
        Me.txtEfMotor.Text = "80"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(211, 54)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(119, 14)
        Me.Label25.TabIndex = 45
        Me.Label25.Text = "Eficiencia Bombeo (%):"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtNumMatriz)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.txtPasillo)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtdMin)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtNumCadenas)
        Me.GroupBox2.Controls.Add(Me.txtDistCadenas)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label11)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.txtNumPlacasPorCadena)
        Me.GroupBox2.Controls.Add(Me.txtDisPlacas)
        Me.GroupBox2.Location = New System.Drawing.Point(436, 12)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(397, 116)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Matriz y Cadenas"
        '
        'txtNumMatriz
        '
        Me.txtNumMatriz.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumMatriz.Location = New System.Drawing.Point(145, 81)
        Me.txtNumMatriz.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtNumMatriz.Name = "txtNumMatriz"
        Me.txtNumMatriz.Size = New System.Drawing.Size(37, 20)
        Me.txtNumMatriz.TabIndex = 12
        Me.txtNumMatriz.Text = "3"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(59, 84)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(81, 14)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Nº de Matrices:"
        '
        'txtPasillo
        '
        Me.txtPasillo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPasillo.Location = New System.Drawing.Point(306, 81)
        Me.txtPasillo.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtPasillo.Name = "txtPasillo"
        Me.txtPasillo.Size = New System.Drawing.Size(37, 20)
        Me.txtPasillo.TabIndex = 13
        Me.txtPasillo.Text = "2000"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(208, 84)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(95, 14)
        Me.Label12.TabIndex = 35
        Me.Label12.Text = "Entre Pasillo (mm):"
        '
        'txtdMin
        '
        Me.txtdMin.BackColor = System.Drawing.Color.LightGoldenrodYellow
        Me.txtdMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdMin.Location = New System.Drawing.Point(351, 51)
        Me.txtdMin.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtdMin.Name = "txtdMin"
        Me.txtdMin.ReadOnly = True
        Me.txtdMin.Size = New System.Drawing.Size(37, 20)
        Me.txtdMin.TabIndex = 38
        Me.txtdMin.Text = "0"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(55, 54)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(82, 14)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Nº de cadenas:"
        '
        'txtNumCadenas
        '
        Me.txtNumCadenas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumCadenas.Location = New System.Drawing.Point(145, 51)
        Me.txtNumCadenas.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtNumCadenas.Name = "txtNumCadenas"
        Me.txtNumCadenas.Size = New System.Drawing.Size(37, 20)
        Me.txtNumCadenas.TabIndex = 10
        Me.txtNumCadenas.Text = "3"
        '
        'txtDistCadenas
        '
        Me.txtDistCadenas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDistCadenas.Location = New System.Drawing.Point(306, 50)
        Me.txtDistCadenas.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtDistCadenas.Name = "txtDistCadenas"
        Me.txtDistCadenas.Size = New System.Drawing.Size(37, 20)
        Me.txtDistCadenas.TabIndex = 11
        Me.txtDistCadenas.Text = "0"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(10, 28)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(130, 14)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "Nº de placas por cadena:"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(196, 54)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(107, 14)
        Me.Label11.TabIndex = 32
        Me.Label11.Text = "Entre cadenas (mm):"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(206, 27)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(97, 14)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Entre placas (mm):"
        '
        'txtNumPlacasPorCadena
        '
        Me.txtNumPlacasPorCadena.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumPlacasPorCadena.Location = New System.Drawing.Point(145, 24)
        Me.txtNumPlacasPorCadena.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtNumPlacasPorCadena.Name = "txtNumPlacasPorCadena"
        Me.txtNumPlacasPorCadena.Size = New System.Drawing.Size(37, 20)
        Me.txtNumPlacasPorCadena.TabIndex = 8
        Me.txtNumPlacasPorCadena.Text = "20"
        '
        'txtDisPlacas
        '
        Me.txtDisPlacas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDisPlacas.Location = New System.Drawing.Point(306, 24)
        Me.txtDisPlacas.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtDisPlacas.Name = "txtDisPlacas"
        Me.txtDisPlacas.Size = New System.Drawing.Size(37, 20)
        Me.txtDisPlacas.TabIndex = 9
        Me.txtDisPlacas.Text = "0"
        '
        'Label15
        '
        Me.Label15.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(1039, 453)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(26, 14)
        Me.Label15.TabIndex = 41
        Me.Label15.Text = "LTot"
        Me.Label15.Visible = False
        '
        'Label16
        '
        Me.Label16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(1039, 429)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(28, 14)
        Me.Label16.TabIndex = 40
        Me.Label16.Text = "HTot"
        Me.Label16.Visible = False
        '
        'txtLTot
        '
        Me.txtLTot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtLTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLTot.Location = New System.Drawing.Point(1076, 450)
        Me.txtLTot.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtLTot.Name = "txtLTot"
        Me.txtLTot.Size = New System.Drawing.Size(59, 20)
        Me.txtLTot.TabIndex = 39
        Me.txtLTot.Text = "0"
        Me.txtLTot.Visible = False
        '
        'txtHTot
        '
        Me.txtHTot.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtHTot.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtHTot.Location = New System.Drawing.Point(1076, 426)
        Me.txtHTot.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtHTot.Name = "txtHTot"
        Me.txtHTot.Size = New System.Drawing.Size(59, 20)
        Me.txtHTot.TabIndex = 38
        Me.txtHTot.Text = "0"
        Me.txtHTot.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.Location = New System.Drawing.Point(948, 185)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(275, 472)
        Me.TextBox1.TabIndex = 26
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.Controls.Add(Me.txtEfMotor)
        Me.GroupBox3.Controls.Add(Me.chkUseQMes)
        Me.GroupBox3.Controls.Add(Me.txtSup)
        Me.GroupBox3.Controls.Add(Me.Label25)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.cbxNode)
        Me.GroupBox3.Controls.Add(Me.Label21)
        Me.GroupBox3.Controls.Add(Me.txtQMax)
        Me.GroupBox3.Controls.Add(Me.Label18)
        Me.GroupBox3.Controls.Add(Me.Label19)
        Me.GroupBox3.Controls.Add(Me.txtPMin)
        Me.GroupBox3.Location = New System.Drawing.Point(841, 11)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(381, 117)
        Me.GroupBox3.TabIndex = 42
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Consumo"
        '
        'chkUseQMes
        '
        Me.chkUseQMes.AutoSize = True
        Me.chkUseQMes.Checked = True
        Me.chkUseQMes.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseQMes.Location = New System.Drawing.Point(169, 84)
        Me.chkUseQMes.Name = "chkUseQMes"
        Me.chkUseQMes.Size = New System.Drawing.Size(132, 18)
        Me.chkUseQMes.TabIndex = 40
        Me.chkUseQMes.Text = "Usar QClem mensuals"
        Me.chkUseQMes.UseVisualStyleBackColor = True
        '
        'txtSup
        '
        Me.txtSup.BackColor = System.Drawing.SystemColors.Info
        Me.txtSup.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSup.Location = New System.Drawing.Point(97, 55)
        Me.txtSup.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtSup.Name = "txtSup"
        Me.txtSup.ReadOnly = True
        Me.txtSup.Size = New System.Drawing.Size(51, 20)
        Me.txtSup.TabIndex = 38
        Me.txtSup.Text = "0"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(12, 28)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(38, 14)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Nodo :"
        '
        'cbxNode
        '
        Me.cbxNode.FormattingEnabled = True
        Me.cbxNode.Location = New System.Drawing.Point(57, 21)
        Me.cbxNode.Name = "cbxNode"
        Me.cbxNode.Size = New System.Drawing.Size(140, 22)
        Me.cbxNode.TabIndex = 36
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(7, 58)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(82, 14)
        Me.Label21.TabIndex = 39
        Me.Label21.Text = "Superficie (ha):"
        '
        'txtQMax
        '
        Me.txtQMax.BackColor = System.Drawing.SystemColors.Info
        Me.txtQMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQMax.Location = New System.Drawing.Point(97, 79)
        Me.txtQMax.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtQMax.Name = "txtQMax"
        Me.txtQMax.Size = New System.Drawing.Size(51, 20)
        Me.txtQMax.TabIndex = 32
        Me.txtQMax.Text = "0"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(218, 24)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(112, 14)
        Me.Label18.TabIndex = 34
        Me.Label18.Text = "Altura Bombeo (mca):"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(29, 82)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(60, 14)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "QMax (l/s):"
        '
        'txtPMin
        '
        Me.txtPMin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMin.Location = New System.Drawing.Point(338, 21)
        Me.txtPMin.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtPMin.Name = "txtPMin"
        Me.txtPMin.Size = New System.Drawing.Size(36, 20)
        Me.txtPMin.TabIndex = 33
        Me.txtPMin.Text = "0"
        '
        'Label22
        '
        Me.Label22.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(957, 136)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(91, 14)
        Me.Label22.TabIndex = 43
        Me.Label22.Text = "Pot. Parque (kW):"
        '
        'Label23
        '
        Me.Label23.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(952, 162)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(96, 14)
        Me.Label23.TabIndex = 44
        Me.Label23.Text = "Pot. Bombeo (kW):"
        '
        'Label24
        '
        Me.Label24.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(1117, 136)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(107, 16)
        Me.Label24.TabIndex = 45
        Me.Label24.Text = "Ratio Potencias"
        '
        'txtPotParque
        '
        Me.txtPotParque.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPotParque.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPotParque.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPotParque.Location = New System.Drawing.Point(1052, 133)
        Me.txtPotParque.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtPotParque.Name = "txtPotParque"
        Me.txtPotParque.ReadOnly = True
        Me.txtPotParque.Size = New System.Drawing.Size(57, 20)
        Me.txtPotParque.TabIndex = 44
        Me.txtPotParque.Text = "0"
        '
        'txtPotBombeo
        '
        Me.txtPotBombeo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPotBombeo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPotBombeo.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPotBombeo.Location = New System.Drawing.Point(1052, 159)
        Me.txtPotBombeo.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.txtPotBombeo.Name = "txtPotBombeo"
        Me.txtPotBombeo.ReadOnly = True
        Me.txtPotBombeo.Size = New System.Drawing.Size(57, 20)
        Me.txtPotBombeo.TabIndex = 46
        Me.txtPotBombeo.Text = "0"
        '
        'lblRatio
        '
        Me.lblRatio.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRatio.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblRatio.Location = New System.Drawing.Point(1116, 154)
        Me.lblRatio.Name = "lblRatio"
        Me.lblRatio.Size = New System.Drawing.Size(108, 27)
        Me.lblRatio.TabIndex = 47
        Me.lblRatio.Text = "0.00"
        Me.lblRatio.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(948, 663)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(119, 52)
        Me.Button2.TabIndex = 48
        Me.Button2.Text = "Consolidar"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'lblEstado
        '
        Me.lblEstado.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblEstado.AutoSize = True
        Me.lblEstado.BackColor = System.Drawing.Color.White
        Me.lblEstado.Font = New System.Drawing.Font("Arial", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEstado.ForeColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblEstado.Location = New System.Drawing.Point(203, 248)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(576, 41)
        Me.lblEstado.TabIndex = 49
        Me.lblEstado.Text = "Conectando con servidor PVGIS..."
        '
        'frmParqueSolar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1236, 719)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.lblRatio)
        Me.Controls.Add(Me.txtPotBombeo)
        Me.Controls.Add(Me.txtPotParque)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.txtLTot)
        Me.Controls.Add(Me.txtHTot)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chartPV)
        Me.Controls.Add(Me.dgvMensual)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtLon)
        Me.Controls.Add(Me.txtLat)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmParqueSolar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dimensionamiento de Parque Solar (Beta)"
        CType(Me.dgvMensual, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chartPV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtLat As System.Windows.Forms.TextBox
    Friend WithEvents txtLon As System.Windows.Forms.TextBox
    Friend WithEvents txtPeak As System.Windows.Forms.TextBox
    Friend WithEvents txtLoss As System.Windows.Forms.TextBox
    Friend WithEvents txtAngle As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents txtAspect As TextBox
    Friend WithEvents dgvMensual As DataGridView
    Friend WithEvents chartPV As DataVisualization.Charting.Chart
    Friend WithEvents txtL As TextBox
    Friend WithEvents txtH As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtNumCadenas As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents txtNumPlacasPorCadena As TextBox
    Friend WithEvents txtdMin As TextBox
    Friend WithEvents txtPasillo As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents txtDistCadenas As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txtDisPlacas As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents txtLTot As TextBox
    Friend WithEvents txtHTot As TextBox
    Friend WithEvents txtNumMatriz As TextBox
    Friend WithEvents txtDeltaEntreCadenas As TextBox
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents txtHPlanta As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label20 As Label
    Friend WithEvents cbxNode As ComboBox
    Friend WithEvents txtQMax As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents txtPMin As TextBox
    Friend WithEvents M0 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents M2 As DataGridViewTextBoxColumn
    Friend WithEvents M3 As DataGridViewTextBoxColumn
    Friend WithEvents M4 As DataGridViewTextBoxColumn
    Friend WithEvents M5 As DataGridViewTextBoxColumn
    Friend WithEvents M6 As DataGridViewTextBoxColumn
    Friend WithEvents M7 As DataGridViewTextBoxColumn
    Friend WithEvents M8 As DataGridViewTextBoxColumn
    Friend WithEvents M9 As DataGridViewTextBoxColumn
    Friend WithEvents M10 As DataGridViewTextBoxColumn
    Friend WithEvents M11 As DataGridViewTextBoxColumn
    Friend WithEvents M12 As DataGridViewTextBoxColumn
    Friend WithEvents txtSup As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents chkUseQMes As CheckBox
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents txtPotParque As TextBox
    Friend WithEvents txtPotBombeo As TextBox
    Friend WithEvents lblRatio As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents txtEfMotor As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents lblEstado As Label
End Class
