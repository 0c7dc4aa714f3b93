<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRI_Goteros
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRI_Goteros))
        Me.cbxArcos = New System.Windows.Forms.ComboBox()
        Me.lnkRecuperarseleccion = New System.Windows.Forms.LinkLabel()
        Me.MSChartQH = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.txtTurno = New System.Windows.Forms.TextBox()
        Me.txtPMinNodoFinal = New System.Windows.Forms.TextBox()
        Me.lblTurno = New System.Windows.Forms.Label()
        Me.lblPmin = New System.Windows.Forms.Label()
        Me.txtdH = New System.Windows.Forms.TextBox()
        Me.chkPabs = New System.Windows.Forms.CheckBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdCalcular = New System.Windows.Forms.Button()
        Me.txtPMaxima = New System.Windows.Forms.TextBox()
        Me.txtPMinAuto = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.lblPMinAutoFin = New System.Windows.Forms.Label()
        Me.txtPin = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkCenterMap = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtQTotalGoterosLS = New System.Windows.Forms.TextBox()
        Me.txtQTotalGoterosLH = New System.Windows.Forms.TextBox()
        Me.txtZini = New System.Windows.Forms.TextBox()
        Me.txtNTotalEmis = New System.Windows.Forms.TextBox()
        Me.txtPest = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtPDinFin = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.txtPestIni = New System.Windows.Forms.TextBox()
        Me.txtPDinIni = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtZFin = New System.Windows.Forms.TextBox()
        Me.txtNFin = New System.Windows.Forms.TextBox()
        Me.txtNINI = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtNLineas = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtPMaxGotero = New System.Windows.Forms.TextBox()
        Me.txtPMinGotero = New System.Windows.Forms.TextBox()
        Me.txtEspacio = New System.Windows.Forms.TextBox()
        Me.txtQLs = New System.Windows.Forms.TextBox()
        Me.txtQLH = New System.Windows.Forms.TextBox()
        Me.txtK = New System.Windows.Forms.TextBox()
        Me.txtDmm = New System.Windows.Forms.TextBox()
        Me.txtRmm = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.txtC = New System.Windows.Forms.TextBox()
        Me.txtExp = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.chkUpdatePmin = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LinkPaste = New System.Windows.Forms.LinkLabel()
        Me.cmdRecuperarArco = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LinkCopy = New System.Windows.Forms.LinkLabel()
        Me.cbxModelo = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtVarRelP = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtMinP = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtPOut = New System.Windows.Forms.TextBox()
        Me.txtQEq = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtPMaxAuto = New System.Windows.Forms.TextBox()
        Me.lblPMaxAutoFin = New System.Windows.Forms.Label()
        Me.txtPresionReqMinInicioramal = New System.Windows.Forms.TextBox()
        Me.PRequeridaEntrada = New System.Windows.Forms.Label()
        Me.txtPMaxNodoFinal = New System.Windows.Forms.TextBox()
        Me.txtSector = New System.Windows.Forms.TextBox()
        Me.txtQTotalOut = New System.Windows.Forms.TextBox()
        Me.txtQTotalIN = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        CType(Me.MSChartQH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbxArcos
        '
        Me.cbxArcos.FormattingEnabled = True
        Me.cbxArcos.Location = New System.Drawing.Point(12, 10)
        Me.cbxArcos.Name = "cbxArcos"
        Me.cbxArcos.Size = New System.Drawing.Size(140, 22)
        Me.cbxArcos.TabIndex = 73
        '
        'lnkRecuperarseleccion
        '
        Me.lnkRecuperarseleccion.AutoSize = True
        Me.lnkRecuperarseleccion.Location = New System.Drawing.Point(175, 415)
        Me.lnkRecuperarseleccion.Name = "lnkRecuperarseleccion"
        Me.lnkRecuperarseleccion.Size = New System.Drawing.Size(108, 14)
        Me.lnkRecuperarseleccion.TabIndex = 80
        Me.lnkRecuperarseleccion.TabStop = True
        Me.lnkRecuperarseleccion.Text = "Recuperar Selección"
        Me.lnkRecuperarseleccion.Visible = False
        '
        'MSChartQH
        '
        Me.MSChartQH.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.MSChartQH.BackColor = System.Drawing.SystemColors.ButtonFace
        ChartArea1.AxisX.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisX.Minimum = 0.0R
        ChartArea1.AxisX.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea1.AxisX.Title = "L (m)"
        ChartArea1.AxisX.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisX2.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisX2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX2.MajorGrid.LineColor = System.Drawing.Color.LightGray
        ChartArea1.AxisY.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea1.AxisY.Title = "P (m)"
        ChartArea1.AxisY.TitleFont = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.AxisY2.LabelAutoFitMaxFontSize = 7
        ChartArea1.AxisY2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY2.MajorGrid.LineColor = System.Drawing.Color.Gainsboro
        ChartArea1.AxisY2.Minimum = 0.0R
        ChartArea1.AxisY2.Title = "Z (m)"
        ChartArea1.AxisY2.TitleFont = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        ChartArea1.Name = "ChartArea1"
        ChartArea1.ShadowOffset = 5
        Me.MSChartQH.ChartAreas.Add(ChartArea1)
        Me.MSChartQH.Location = New System.Drawing.Point(448, 189)
        Me.MSChartQH.Name = "MSChartQH"
        Me.MSChartQH.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.Bright
        Series1.BackImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Series1.ChartArea = "ChartArea1"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Area
        Series1.Color = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Series1.LabelToolTip = "#LABEL"
        Series1.MarkerImageTransparentColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Series1.Name = "Z"
        Series1.YAxisType = System.Windows.Forms.DataVisualization.Charting.AxisType.Secondary
        Series2.ChartArea = "ChartArea1"
        Series2.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series2.Color = System.Drawing.Color.Red
        Series2.Name = "P"
        Series2.ShadowColor = System.Drawing.Color.Silver
        Series2.ShadowOffset = 1
        Me.MSChartQH.Series.Add(Series1)
        Me.MSChartQH.Series.Add(Series2)
        Me.MSChartQH.Size = New System.Drawing.Size(447, 245)
        Me.MSChartQH.TabIndex = 74
        Me.MSChartQH.Text = "Chart1"
        '
        'txtTurno
        '
        Me.txtTurno.BackColor = System.Drawing.Color.White
        Me.txtTurno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTurno.Location = New System.Drawing.Point(380, 10)
        Me.txtTurno.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTurno.Name = "txtTurno"
        Me.txtTurno.Size = New System.Drawing.Size(27, 20)
        Me.txtTurno.TabIndex = 77
        '
        'txtPMinNodoFinal
        '
        Me.txtPMinNodoFinal.BackColor = System.Drawing.Color.White
        Me.txtPMinNodoFinal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMinNodoFinal.Location = New System.Drawing.Point(247, 10)
        Me.txtPMinNodoFinal.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPMinNodoFinal.Name = "txtPMinNodoFinal"
        Me.txtPMinNodoFinal.Size = New System.Drawing.Size(33, 20)
        Me.txtPMinNodoFinal.TabIndex = 75
        '
        'lblTurno
        '
        Me.lblTurno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTurno.Location = New System.Drawing.Point(325, 12)
        Me.lblTurno.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTurno.Name = "lblTurno"
        Me.lblTurno.Size = New System.Drawing.Size(51, 18)
        Me.lblTurno.TabIndex = 78
        Me.lblTurno.Text = "Turno:"
        Me.lblTurno.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPmin
        '
        Me.lblPmin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPmin.Location = New System.Drawing.Point(157, 12)
        Me.lblPmin.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPmin.Name = "lblPmin"
        Me.lblPmin.Size = New System.Drawing.Size(86, 19)
        Me.lblPmin.TabIndex = 76
        Me.lblPmin.Text = "PMin / PMax:"
        Me.lblPmin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtdH
        '
        Me.txtdH.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtdH.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtdH.Location = New System.Drawing.Point(831, 7)
        Me.txtdH.Name = "txtdH"
        Me.txtdH.ReadOnly = True
        Me.txtdH.Size = New System.Drawing.Size(58, 20)
        Me.txtdH.TabIndex = 85
        Me.txtdH.Text = "20"
        '
        'chkPabs
        '
        Me.chkPabs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkPabs.AutoSize = True
        Me.chkPabs.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPabs.Location = New System.Drawing.Point(804, 418)
        Me.chkPabs.Name = "chkPabs"
        Me.chkPabs.Size = New System.Drawing.Size(80, 14)
        Me.chkPabs.TabIndex = 86
        Me.chkPabs.Text = "Presion absoluta"
        Me.chkPabs.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(703, 8)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(122, 20)
        Me.Label8.TabIndex = 84
        Me.Label8.Text = "Perdida de Carga"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdCalcular
        '
        Me.cmdCalcular.Location = New System.Drawing.Point(784, 87)
        Me.cmdCalcular.Name = "cmdCalcular"
        Me.cmdCalcular.Size = New System.Drawing.Size(105, 71)
        Me.cmdCalcular.TabIndex = 75
        Me.cmdCalcular.Text = "Calcular Perfil Presiones y PMinAuto"
        Me.cmdCalcular.UseVisualStyleBackColor = True
        '
        'txtPMaxima
        '
        Me.txtPMaxima.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPMaxima.Location = New System.Drawing.Point(613, 61)
        Me.txtPMaxima.Name = "txtPMaxima"
        Me.txtPMaxima.ReadOnly = True
        Me.txtPMaxima.Size = New System.Drawing.Size(58, 20)
        Me.txtPMaxima.TabIndex = 82
        Me.txtPMaxima.Text = "20"
        '
        'txtPMinAuto
        '
        Me.txtPMinAuto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPMinAuto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMinAuto.Location = New System.Drawing.Point(720, 87)
        Me.txtPMinAuto.Name = "txtPMinAuto"
        Me.txtPMinAuto.ReadOnly = True
        Me.txtPMinAuto.Size = New System.Drawing.Size(58, 20)
        Me.txtPMinAuto.TabIndex = 81
        Me.txtPMinAuto.Text = "20"
        '
        'Label17
        '
        Me.Label17.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label17.Location = New System.Drawing.Point(485, 61)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(122, 20)
        Me.Label17.TabIndex = 79
        Me.Label17.Text = "Presión máxima"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPMinAutoFin
        '
        Me.lblPMinAutoFin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPMinAutoFin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMinAutoFin.Location = New System.Drawing.Point(485, 87)
        Me.lblPMinAutoFin.Name = "lblPMinAutoFin"
        Me.lblPMinAutoFin.Size = New System.Drawing.Size(229, 20)
        Me.lblPMinAutoFin.TabIndex = 78
        Me.lblPMinAutoFin.Text = "PMin Requerida Nodo Final (PMinAuto)"
        Me.lblPMinAutoFin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPin
        '
        Me.txtPin.BackColor = System.Drawing.Color.White
        Me.txtPin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPin.Location = New System.Drawing.Point(613, 8)
        Me.txtPin.Name = "txtPin"
        Me.txtPin.Size = New System.Drawing.Size(58, 20)
        Me.txtPin.TabIndex = 77
        Me.txtPin.Text = "20"
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(485, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(122, 20)
        Me.Label7.TabIndex = 76
        Me.Label7.Text = "Presion Entrada"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkCenterMap
        '
        Me.chkCenterMap.AutoSize = True
        Me.chkCenterMap.Location = New System.Drawing.Point(12, 415)
        Me.chkCenterMap.Name = "chkCenterMap"
        Me.chkCenterMap.Size = New System.Drawing.Size(155, 18)
        Me.chkCenterMap.TabIndex = 81
        Me.chkCenterMap.Text = "Centrar mapa en selección"
        Me.chkCenterMap.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtQTotalOut)
        Me.GroupBox4.Controls.Add(Me.txtQTotalIN)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.txtQTotalGoterosLS)
        Me.GroupBox4.Controls.Add(Me.txtQTotalGoterosLH)
        Me.GroupBox4.Controls.Add(Me.txtZini)
        Me.GroupBox4.Controls.Add(Me.txtNTotalEmis)
        Me.GroupBox4.Controls.Add(Me.txtPest)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.txtPDinFin)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label24)
        Me.GroupBox4.Controls.Add(Me.Label21)
        Me.GroupBox4.Controls.Add(Me.Label26)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.txtL)
        Me.GroupBox4.Controls.Add(Me.txtPestIni)
        Me.GroupBox4.Controls.Add(Me.txtPDinIni)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.txtZFin)
        Me.GroupBox4.Controls.Add(Me.txtNFin)
        Me.GroupBox4.Controls.Add(Me.txtNINI)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 42)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(442, 173)
        Me.GroupBox4.TabIndex = 87
        Me.GroupBox4.TabStop = False
        '
        'txtQTotalGoterosLS
        '
        Me.txtQTotalGoterosLS.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQTotalGoterosLS.Location = New System.Drawing.Point(373, 137)
        Me.txtQTotalGoterosLS.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQTotalGoterosLS.Name = "txtQTotalGoterosLS"
        Me.txtQTotalGoterosLS.ReadOnly = True
        Me.txtQTotalGoterosLS.Size = New System.Drawing.Size(50, 20)
        Me.txtQTotalGoterosLS.TabIndex = 98
        '
        'txtQTotalGoterosLH
        '
        Me.txtQTotalGoterosLH.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQTotalGoterosLH.Location = New System.Drawing.Point(318, 137)
        Me.txtQTotalGoterosLH.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQTotalGoterosLH.Name = "txtQTotalGoterosLH"
        Me.txtQTotalGoterosLH.ReadOnly = True
        Me.txtQTotalGoterosLH.Size = New System.Drawing.Size(51, 20)
        Me.txtQTotalGoterosLH.TabIndex = 99
        '
        'txtZini
        '
        Me.txtZini.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtZini.Location = New System.Drawing.Point(318, 39)
        Me.txtZini.Margin = New System.Windows.Forms.Padding(2)
        Me.txtZini.Name = "txtZini"
        Me.txtZini.ReadOnly = True
        Me.txtZini.Size = New System.Drawing.Size(51, 20)
        Me.txtZini.TabIndex = 59
        '
        'txtNTotalEmis
        '
        Me.txtNTotalEmis.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNTotalEmis.Location = New System.Drawing.Point(111, 137)
        Me.txtNTotalEmis.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNTotalEmis.Name = "txtNTotalEmis"
        Me.txtNTotalEmis.ReadOnly = True
        Me.txtNTotalEmis.Size = New System.Drawing.Size(46, 20)
        Me.txtNTotalEmis.TabIndex = 97
        '
        'txtPest
        '
        Me.txtPest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPest.Location = New System.Drawing.Point(373, 89)
        Me.txtPest.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPest.Name = "txtPest"
        Me.txtPest.ReadOnly = True
        Me.txtPest.Size = New System.Drawing.Size(50, 20)
        Me.txtPest.TabIndex = 30
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(162, 139)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(148, 18)
        Me.Label12.TabIndex = 94
        Me.Label12.Text = "Caudal Goteros (l/h)|(l/s)"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPDinFin
        '
        Me.txtPDinFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDinFin.Location = New System.Drawing.Point(373, 64)
        Me.txtPDinFin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDinFin.Name = "txtPDinFin"
        Me.txtPDinFin.ReadOnly = True
        Me.txtPDinFin.Size = New System.Drawing.Size(50, 20)
        Me.txtPDinFin.TabIndex = 29
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(6, 139)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(100, 17)
        Me.Label10.TabIndex = 92
        Me.Label10.Text = "Nº Total emisores"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(5, 17)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(0, 14)
        Me.Label24.TabIndex = 26
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(26, 92)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(284, 17)
        Me.Label21.TabIndex = 54
        Me.Label21.Text = "Pres. Estática Inicial / Final (m)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(4, 17)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(91, 15)
        Me.Label26.TabIndex = 47
        Me.Label26.Text = "Longitud (m)"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(205, 16)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(105, 18)
        Me.Label18.TabIndex = 65
        Me.Label18.Text = "Nodos Inicial / Final"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtL
        '
        Me.txtL.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtL.Location = New System.Drawing.Point(99, 14)
        Me.txtL.Margin = New System.Windows.Forms.Padding(2)
        Me.txtL.Name = "txtL"
        Me.txtL.ReadOnly = True
        Me.txtL.Size = New System.Drawing.Size(48, 20)
        Me.txtL.TabIndex = 48
        '
        'txtPestIni
        '
        Me.txtPestIni.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPestIni.Location = New System.Drawing.Point(318, 90)
        Me.txtPestIni.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPestIni.Name = "txtPestIni"
        Me.txtPestIni.ReadOnly = True
        Me.txtPestIni.Size = New System.Drawing.Size(51, 20)
        Me.txtPestIni.TabIndex = 56
        '
        'txtPDinIni
        '
        Me.txtPDinIni.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDinIni.Location = New System.Drawing.Point(318, 64)
        Me.txtPDinIni.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDinIni.Name = "txtPDinIni"
        Me.txtPDinIni.ReadOnly = True
        Me.txtPDinIni.Size = New System.Drawing.Size(51, 20)
        Me.txtPDinIni.TabIndex = 55
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(27, 39)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(283, 20)
        Me.Label22.TabIndex = 61
        Me.Label22.Text = "Cotas Inicial / Final (m)"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(32, 65)
        Me.Label23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(278, 18)
        Me.Label23.TabIndex = 57
        Me.Label23.Text = "Pres. Dinamica Inicial /Final (m)"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZFin
        '
        Me.txtZFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtZFin.Location = New System.Drawing.Point(373, 39)
        Me.txtZFin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtZFin.Name = "txtZFin"
        Me.txtZFin.ReadOnly = True
        Me.txtZFin.Size = New System.Drawing.Size(50, 20)
        Me.txtZFin.TabIndex = 60
        '
        'txtNFin
        '
        Me.txtNFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNFin.Location = New System.Drawing.Point(373, 15)
        Me.txtNFin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNFin.Name = "txtNFin"
        Me.txtNFin.ReadOnly = True
        Me.txtNFin.Size = New System.Drawing.Size(50, 20)
        Me.txtNFin.TabIndex = 53
        '
        'txtNINI
        '
        Me.txtNINI.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNINI.Location = New System.Drawing.Point(318, 15)
        Me.txtNINI.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNINI.Name = "txtNINI"
        Me.txtNINI.ReadOnly = True
        Me.txtNINI.Size = New System.Drawing.Size(51, 20)
        Me.txtNINI.TabIndex = 52
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtNLineas)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.txtPMaxGotero)
        Me.GroupBox5.Controls.Add(Me.txtPMinGotero)
        Me.GroupBox5.Controls.Add(Me.txtEspacio)
        Me.GroupBox5.Controls.Add(Me.txtQLs)
        Me.GroupBox5.Controls.Add(Me.txtQLH)
        Me.GroupBox5.Controls.Add(Me.txtK)
        Me.GroupBox5.Controls.Add(Me.txtDmm)
        Me.GroupBox5.Controls.Add(Me.txtRmm)
        Me.GroupBox5.Controls.Add(Me.GroupBox1)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Controls.Add(Me.chkUpdatePmin)
        Me.GroupBox5.Controls.Add(Me.Label3)
        Me.GroupBox5.Controls.Add(Me.LinkPaste)
        Me.GroupBox5.Controls.Add(Me.cmdRecuperarArco)
        Me.GroupBox5.Controls.Add(Me.Label2)
        Me.GroupBox5.Controls.Add(Me.Label4)
        Me.GroupBox5.Controls.Add(Me.LinkCopy)
        Me.GroupBox5.Controls.Add(Me.cbxModelo)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label15)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.cmdOK)
        Me.GroupBox5.Location = New System.Drawing.Point(7, 221)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(442, 191)
        Me.GroupBox5.TabIndex = 88
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Lateral de goteros"
        '
        'txtNLineas
        '
        Me.txtNLineas.BackColor = System.Drawing.Color.White
        Me.txtNLineas.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNLineas.Location = New System.Drawing.Point(111, 20)
        Me.txtNLineas.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNLineas.Name = "txtNLineas"
        Me.txtNLineas.Size = New System.Drawing.Size(24, 20)
        Me.txtNLineas.TabIndex = 98
        Me.txtNLineas.Text = "1"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(18, 20)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(88, 19)
        Me.Label20.TabIndex = 97
        Me.Label20.Text = "Nº Mangueras"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPMaxGotero
        '
        Me.txtPMaxGotero.BackColor = System.Drawing.Color.White
        Me.txtPMaxGotero.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMaxGotero.Location = New System.Drawing.Point(394, 115)
        Me.txtPMaxGotero.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPMaxGotero.Name = "txtPMaxGotero"
        Me.txtPMaxGotero.Size = New System.Drawing.Size(33, 20)
        Me.txtPMaxGotero.TabIndex = 86
        Me.txtPMaxGotero.Text = "5"
        '
        'txtPMinGotero
        '
        Me.txtPMinGotero.BackColor = System.Drawing.Color.White
        Me.txtPMinGotero.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMinGotero.Location = New System.Drawing.Point(265, 115)
        Me.txtPMinGotero.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPMinGotero.Name = "txtPMinGotero"
        Me.txtPMinGotero.Size = New System.Drawing.Size(33, 20)
        Me.txtPMinGotero.TabIndex = 84
        Me.txtPMinGotero.Text = "5"
        '
        'txtEspacio
        '
        Me.txtEspacio.Location = New System.Drawing.Point(394, 52)
        Me.txtEspacio.Name = "txtEspacio"
        Me.txtEspacio.Size = New System.Drawing.Size(33, 20)
        Me.txtEspacio.TabIndex = 4
        Me.txtEspacio.Text = "0.5"
        '
        'txtQLs
        '
        Me.txtQLs.Location = New System.Drawing.Point(305, 86)
        Me.txtQLs.Name = "txtQLs"
        Me.txtQLs.Size = New System.Drawing.Size(50, 20)
        Me.txtQLs.TabIndex = 19
        Me.txtQLs.Text = "2.3"
        '
        'txtQLH
        '
        Me.txtQLH.Location = New System.Drawing.Point(266, 86)
        Me.txtQLH.Name = "txtQLH"
        Me.txtQLH.Size = New System.Drawing.Size(33, 20)
        Me.txtQLH.TabIndex = 6
        Me.txtQLH.Text = "2.3"
        '
        'txtK
        '
        Me.txtK.Location = New System.Drawing.Point(394, 86)
        Me.txtK.Name = "txtK"
        Me.txtK.Size = New System.Drawing.Size(33, 20)
        Me.txtK.TabIndex = 8
        Me.txtK.Text = "1.3"
        '
        'txtDmm
        '
        Me.txtDmm.Location = New System.Drawing.Point(87, 52)
        Me.txtDmm.Name = "txtDmm"
        Me.txtDmm.Size = New System.Drawing.Size(32, 20)
        Me.txtDmm.TabIndex = 10
        Me.txtDmm.Text = "14.1"
        '
        'txtRmm
        '
        Me.txtRmm.Location = New System.Drawing.Point(241, 52)
        Me.txtRmm.Name = "txtRmm"
        Me.txtRmm.Size = New System.Drawing.Size(46, 20)
        Me.txtRmm.TabIndex = 12
        Me.txtRmm.Text = "1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtC)
        Me.GroupBox1.Controls.Add(Me.txtExp)
        Me.GroupBox1.Controls.Add(Me.Label29)
        Me.GroupBox1.Controls.Add(Me.Label27)
        Me.GroupBox1.Controls.Add(Me.Label30)
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Location = New System.Drawing.Point(5, 86)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(130, 71)
        Me.GroupBox1.TabIndex = 96
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Visible = False
        '
        'txtC
        '
        Me.txtC.BackColor = System.Drawing.Color.White
        Me.txtC.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtC.Location = New System.Drawing.Point(33, 44)
        Me.txtC.Margin = New System.Windows.Forms.Padding(2)
        Me.txtC.Name = "txtC"
        Me.txtC.Size = New System.Drawing.Size(30, 20)
        Me.txtC.TabIndex = 92
        Me.txtC.Text = "5"
        '
        'txtExp
        '
        Me.txtExp.BackColor = System.Drawing.Color.White
        Me.txtExp.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtExp.Location = New System.Drawing.Point(79, 31)
        Me.txtExp.Margin = New System.Windows.Forms.Padding(2)
        Me.txtExp.Name = "txtExp"
        Me.txtExp.Size = New System.Drawing.Size(33, 20)
        Me.txtExp.TabIndex = 94
        Me.txtExp.Text = "0.1"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(6, 17)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(49, 18)
        Me.Label29.TabIndex = 94
        Me.Label29.Text = "Q = C·P"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(56, 44)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(24, 18)
        Me.Label27.TabIndex = 95
        Me.Label27.Text = "· H"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label30.Location = New System.Drawing.Point(38, 9)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(35, 18)
        Me.Label30.TabIndex = 97
        Me.Label30.Text = "Exp "
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(4, 47)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(32, 17)
        Me.Label28.TabIndex = 93
        Me.Label28.Text = "Q = "
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(296, 116)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(93, 18)
        Me.Label19.TabIndex = 87
        Me.Label19.Text = "P. Máxima (m) "
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(143, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(117, 18)
        Me.Label1.TabIndex = 85
        Me.Label1.Text = "P. Nominal (m) "
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkUpdatePmin
        '
        Me.chkUpdatePmin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkUpdatePmin.AutoSize = True
        Me.chkUpdatePmin.Location = New System.Drawing.Point(198, 160)
        Me.chkUpdatePmin.Name = "chkUpdatePmin"
        Me.chkUpdatePmin.Size = New System.Drawing.Size(135, 18)
        Me.chkUpdatePmin.TabIndex = 91
        Me.chkUpdatePmin.Text = "Actualizar PMin / Pmax"
        Me.chkUpdatePmin.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(99, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(161, 18)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Caudal Nominal (l/h)|(l/s) "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LinkPaste
        '
        Me.LinkPaste.AutoSize = True
        Me.LinkPaste.Location = New System.Drawing.Point(6, 171)
        Me.LinkPaste.Name = "LinkPaste"
        Me.LinkPaste.Size = New System.Drawing.Size(35, 14)
        Me.LinkPaste.TabIndex = 83
        Me.LinkPaste.TabStop = True
        Me.LinkPaste.Text = "Pegar"
        '
        'cmdRecuperarArco
        '
        Me.cmdRecuperarArco.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRecuperarArco.Image = CType(resources.GetObject("cmdRecuperarArco.Image"), System.Drawing.Image)
        Me.cmdRecuperarArco.Location = New System.Drawing.Point(405, 19)
        Me.cmdRecuperarArco.Name = "cmdRecuperarArco"
        Me.cmdRecuperarArco.Size = New System.Drawing.Size(22, 22)
        Me.cmdRecuperarArco.TabIndex = 32
        Me.cmdRecuperarArco.UseVisualStyleBackColor = True
        Me.cmdRecuperarArco.Visible = False
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(293, 52)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(95, 20)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Espaciado (m) "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(361, 87)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(27, 19)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Ks "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LinkCopy
        '
        Me.LinkCopy.AutoSize = True
        Me.LinkCopy.Location = New System.Drawing.Point(6, 152)
        Me.LinkCopy.Name = "LinkCopy"
        Me.LinkCopy.Size = New System.Drawing.Size(113, 14)
        Me.LinkCopy.TabIndex = 82
        Me.LinkCopy.TabStop = True
        Me.LinkCopy.Text = "Copiar características"
        '
        'cbxModelo
        '
        Me.cbxModelo.FormattingEnabled = True
        Me.cbxModelo.Location = New System.Drawing.Point(209, 19)
        Me.cbxModelo.Name = "cbxModelo"
        Me.cbxModelo.Size = New System.Drawing.Size(191, 22)
        Me.cbxModelo.TabIndex = 20
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(24, 55)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(57, 14)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Dint (mm) "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(125, 55)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(110, 14)
        Me.Label15.TabIndex = 27
        Me.Label15.Text = "Rugosidad (mm)"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(140, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(63, 19)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Modelo"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(344, 152)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(83, 26)
        Me.cmdOK.TabIndex = 31
        Me.cmdOK.Text = "Guardar"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtVarRelP
        '
        Me.txtVarRelP.BackColor = System.Drawing.SystemColors.Control
        Me.txtVarRelP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtVarRelP.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVarRelP.Location = New System.Drawing.Point(831, 33)
        Me.txtVarRelP.Name = "txtVarRelP"
        Me.txtVarRelP.ReadOnly = True
        Me.txtVarRelP.Size = New System.Drawing.Size(58, 20)
        Me.txtVarRelP.TabIndex = 89
        Me.txtVarRelP.Text = "20"
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label6.Location = New System.Drawing.Point(703, 34)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(122, 20)
        Me.Label6.TabIndex = 90
        Me.Label6.Text = "Var. Rel Presión"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMinP
        '
        Me.txtMinP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMinP.Location = New System.Drawing.Point(831, 61)
        Me.txtMinP.Name = "txtMinP"
        Me.txtMinP.ReadOnly = True
        Me.txtMinP.Size = New System.Drawing.Size(58, 20)
        Me.txtMinP.TabIndex = 92
        Me.txtMinP.Text = "20"
        '
        'Label13
        '
        Me.Label13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label13.Location = New System.Drawing.Point(703, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(122, 20)
        Me.Label13.TabIndex = 91
        Me.Label13.Text = "Presión mínima"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label14.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(485, 34)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(122, 20)
        Me.Label14.TabIndex = 93
        Me.Label14.Text = "Presion Final"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPOut
        '
        Me.txtPOut.BackColor = System.Drawing.SystemColors.Control
        Me.txtPOut.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPOut.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPOut.Location = New System.Drawing.Point(613, 34)
        Me.txtPOut.Name = "txtPOut"
        Me.txtPOut.ReadOnly = True
        Me.txtPOut.Size = New System.Drawing.Size(58, 20)
        Me.txtPOut.TabIndex = 94
        Me.txtPOut.Text = "20"
        '
        'txtQEq
        '
        Me.txtQEq.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtQEq.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQEq.Location = New System.Drawing.Point(720, 165)
        Me.txtQEq.Name = "txtQEq"
        Me.txtQEq.ReadOnly = True
        Me.txtQEq.Size = New System.Drawing.Size(58, 20)
        Me.txtQEq.TabIndex = 96
        Me.txtQEq.Text = "20"
        '
        'Label16
        '
        Me.Label16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label16.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(485, 165)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(229, 20)
        Me.Label16.TabIndex = 95
        Me.Label16.Text = "Caudal Eq. de Extremidade (l/s)"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPMaxAuto
        '
        Me.txtPMaxAuto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPMaxAuto.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMaxAuto.Location = New System.Drawing.Point(720, 113)
        Me.txtPMaxAuto.Name = "txtPMaxAuto"
        Me.txtPMaxAuto.ReadOnly = True
        Me.txtPMaxAuto.Size = New System.Drawing.Size(58, 20)
        Me.txtPMaxAuto.TabIndex = 100
        Me.txtPMaxAuto.Text = "20"
        '
        'lblPMaxAutoFin
        '
        Me.lblPMaxAutoFin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPMaxAutoFin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPMaxAutoFin.Location = New System.Drawing.Point(485, 113)
        Me.lblPMaxAutoFin.Name = "lblPMaxAutoFin"
        Me.lblPMaxAutoFin.Size = New System.Drawing.Size(229, 20)
        Me.lblPMaxAutoFin.TabIndex = 99
        Me.lblPMaxAutoFin.Text = "PMax Requerida Nodo Final (PMaxAuto)"
        Me.lblPMaxAutoFin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPresionReqMinInicioramal
        '
        Me.txtPresionReqMinInicioramal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPresionReqMinInicioramal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPresionReqMinInicioramal.Location = New System.Drawing.Point(720, 138)
        Me.txtPresionReqMinInicioramal.Name = "txtPresionReqMinInicioramal"
        Me.txtPresionReqMinInicioramal.ReadOnly = True
        Me.txtPresionReqMinInicioramal.Size = New System.Drawing.Size(58, 20)
        Me.txtPresionReqMinInicioramal.TabIndex = 98
        Me.txtPresionReqMinInicioramal.Text = "20"
        '
        'PRequeridaEntrada
        '
        Me.PRequeridaEntrada.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PRequeridaEntrada.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PRequeridaEntrada.Location = New System.Drawing.Point(485, 138)
        Me.PRequeridaEntrada.Name = "PRequeridaEntrada"
        Me.PRequeridaEntrada.Size = New System.Drawing.Size(229, 20)
        Me.PRequeridaEntrada.TabIndex = 97
        Me.PRequeridaEntrada.Text = "Presion minima requerida entrada"
        Me.PRequeridaEntrada.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPMaxNodoFinal
        '
        Me.txtPMaxNodoFinal.BackColor = System.Drawing.Color.White
        Me.txtPMaxNodoFinal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPMaxNodoFinal.Location = New System.Drawing.Point(284, 10)
        Me.txtPMaxNodoFinal.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPMaxNodoFinal.Name = "txtPMaxNodoFinal"
        Me.txtPMaxNodoFinal.Size = New System.Drawing.Size(33, 20)
        Me.txtPMaxNodoFinal.TabIndex = 101
        '
        'txtSector
        '
        Me.txtSector.BackColor = System.Drawing.Color.White
        Me.txtSector.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSector.Location = New System.Drawing.Point(411, 10)
        Me.txtSector.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSector.Name = "txtSector"
        Me.txtSector.Size = New System.Drawing.Size(38, 20)
        Me.txtSector.TabIndex = 102
        '
        'txtQTotalOut
        '
        Me.txtQTotalOut.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQTotalOut.Location = New System.Drawing.Point(373, 113)
        Me.txtQTotalOut.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQTotalOut.Name = "txtQTotalOut"
        Me.txtQTotalOut.ReadOnly = True
        Me.txtQTotalOut.Size = New System.Drawing.Size(50, 20)
        Me.txtQTotalOut.TabIndex = 101
        '
        'txtQTotalIN
        '
        Me.txtQTotalIN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQTotalIN.Location = New System.Drawing.Point(318, 113)
        Me.txtQTotalIN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQTotalIN.Name = "txtQTotalIN"
        Me.txtQTotalIN.ReadOnly = True
        Me.txtQTotalIN.Size = New System.Drawing.Size(51, 20)
        Me.txtQTotalIN.TabIndex = 102
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(102, 115)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(208, 18)
        Me.Label9.TabIndex = 100
        Me.Label9.Text = "Caudal TOTAL Entrada (l/s) / (l/h)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmRI_Goteros
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(896, 441)
        Me.Controls.Add(Me.txtSector)
        Me.Controls.Add(Me.txtPMaxNodoFinal)
        Me.Controls.Add(Me.txtTurno)
        Me.Controls.Add(Me.txtPMinNodoFinal)
        Me.Controls.Add(Me.txtPMaxAuto)
        Me.Controls.Add(Me.lblPMaxAutoFin)
        Me.Controls.Add(Me.txtPresionReqMinInicioramal)
        Me.Controls.Add(Me.PRequeridaEntrada)
        Me.Controls.Add(Me.txtQEq)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtPOut)
        Me.Controls.Add(Me.txtMinP)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtVarRelP)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.chkPabs)
        Me.Controls.Add(Me.txtdH)
        Me.Controls.Add(Me.chkCenterMap)
        Me.Controls.Add(Me.lnkRecuperarseleccion)
        Me.Controls.Add(Me.cmdCalcular)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtPMinAuto)
        Me.Controls.Add(Me.txtPMaxima)
        Me.Controls.Add(Me.lblTurno)
        Me.Controls.Add(Me.lblPmin)
        Me.Controls.Add(Me.cbxArcos)
        Me.Controls.Add(Me.lblPMinAutoFin)
        Me.Controls.Add(Me.MSChartQH)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtPin)
        Me.Controls.Add(Me.Label17)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmRI_Goteros"
        Me.Text = "Linea de Goteros"
        CType(Me.MSChartQH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cbxArcos As System.Windows.Forms.ComboBox
    Friend WithEvents lnkRecuperarseleccion As System.Windows.Forms.LinkLabel
    Friend WithEvents MSChartQH As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents txtTurno As System.Windows.Forms.TextBox
    Friend WithEvents txtPMinNodoFinal As System.Windows.Forms.TextBox
    Friend WithEvents lblTurno As System.Windows.Forms.Label
    Friend WithEvents lblPmin As System.Windows.Forms.Label
    Friend WithEvents txtdH As System.Windows.Forms.TextBox
    Friend WithEvents chkPabs As System.Windows.Forms.CheckBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdCalcular As System.Windows.Forms.Button
    Friend WithEvents txtPMaxima As System.Windows.Forms.TextBox
    Friend WithEvents txtPMinAuto As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents lblPMinAutoFin As System.Windows.Forms.Label
    Friend WithEvents txtPin As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkCenterMap As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtQTotalGoterosLS As System.Windows.Forms.TextBox
    Friend WithEvents txtQTotalGoterosLH As System.Windows.Forms.TextBox
    Friend WithEvents txtZini As System.Windows.Forms.TextBox
    Friend WithEvents txtNTotalEmis As System.Windows.Forms.TextBox
    Friend WithEvents txtPest As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtPDinFin As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtL As System.Windows.Forms.TextBox
    Friend WithEvents txtPestIni As System.Windows.Forms.TextBox
    Friend WithEvents txtPDinIni As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtZFin As System.Windows.Forms.TextBox
    Friend WithEvents txtNFin As System.Windows.Forms.TextBox
    Friend WithEvents txtNINI As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtNLineas As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtPMaxGotero As System.Windows.Forms.TextBox
    Friend WithEvents txtPMinGotero As System.Windows.Forms.TextBox
    Friend WithEvents txtEspacio As System.Windows.Forms.TextBox
    Friend WithEvents txtQLs As System.Windows.Forms.TextBox
    Friend WithEvents txtQLH As System.Windows.Forms.TextBox
    Friend WithEvents txtK As System.Windows.Forms.TextBox
    Friend WithEvents txtDmm As System.Windows.Forms.TextBox
    Friend WithEvents txtRmm As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents txtC As System.Windows.Forms.TextBox
    Friend WithEvents txtExp As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkUpdatePmin As System.Windows.Forms.CheckBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents LinkPaste As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdRecuperarArco As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents LinkCopy As System.Windows.Forms.LinkLabel
    Friend WithEvents cbxModelo As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtVarRelP As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtMinP As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtPOut As System.Windows.Forms.TextBox
    Friend WithEvents txtQEq As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtPMaxAuto As System.Windows.Forms.TextBox
    Friend WithEvents lblPMaxAutoFin As System.Windows.Forms.Label
    Friend WithEvents txtPresionReqMinInicioramal As System.Windows.Forms.TextBox
    Friend WithEvents PRequeridaEntrada As System.Windows.Forms.Label
    Friend WithEvents txtPMaxNodoFinal As System.Windows.Forms.TextBox
    Friend WithEvents txtSector As System.Windows.Forms.TextBox
    Friend WithEvents txtQTotalOut As System.Windows.Forms.TextBox
    Friend WithEvents txtQTotalIN As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
End Class
