<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmENSimul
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle23 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle24 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ChartArea8 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend8 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series9 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series10 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series11 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series12 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series13 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series14 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series15 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series16 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea3 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend7 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series17 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series18 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series19 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series20 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim Series21 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.txtNIter = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txFromtPercent = New System.Windows.Forms.TextBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.txtToPercent = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtIncrement = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DGrid1 = New System.Windows.Forms.DataGridView()
        Me.optRandom = New System.Windows.Forms.RadioButton()
        Me.optClement = New System.Windows.Forms.RadioButton()
        Me.cbxPercents = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblQClement = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.Chart1 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.Chart2 = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.MSChartPerfil = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.dGridFallos = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtC1 = New System.Windows.Forms.TextBox()
        Me.txtB1 = New System.Windows.Forms.TextBox()
        Me.txtA1 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cbxEB = New System.Windows.Forms.ComboBox()
        Me.dGridQH = New System.Windows.Forms.DataGridView()
        Me.MSChartQH = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.OptPmin = New System.Windows.Forms.RadioButton()
        Me.optPminauto = New System.Windows.Forms.RadioButton()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optHydrogen = New System.Windows.Forms.RadioButton()
        Me.optTurnos = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.chkUseCobTotal = New System.Windows.Forms.CheckBox()
        Me.ChkDiopram = New System.Windows.Forms.CheckBox()
        Me.optAvg = New System.Windows.Forms.RadioButton()
        Me.optMax = New System.Windows.Forms.RadioButton()
        Me.Label12 = New System.Windows.Forms.Label()
        CType(Me.DGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSChartPerfil, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dGridFallos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dGridQH, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.MSChartQH, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(1100, 34)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(98, 24)
        Me.cmdOK.TabIndex = 6
        Me.cmdOK.Text = "Simular"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'txtNIter
        '
        Me.txtNIter.Location = New System.Drawing.Point(50, 42)
        Me.txtNIter.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtNIter.Name = "txtNIter"
        Me.txtNIter.Size = New System.Drawing.Size(36, 20)
        Me.txtNIter.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(24, 21)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(91, 14)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Nº de Escenários"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(140, 24)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(0, 14)
        Me.Label2.TabIndex = 4
        '
        'txFromtPercent
        '
        Me.txFromtPercent.Location = New System.Drawing.Point(143, 41)
        Me.txFromtPercent.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txFromtPercent.Name = "txFromtPercent"
        Me.txFromtPercent.Size = New System.Drawing.Size(36, 20)
        Me.txFromtPercent.TabIndex = 2
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(708, 14)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(106, 18)
        Me.CheckBox1.TabIndex = 5
        Me.CheckBox1.Text = "Abrir en EPANET"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'txtToPercent
        '
        Me.txtToPercent.Location = New System.Drawing.Point(200, 41)
        Me.txtToPercent.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtToPercent.Name = "txtToPercent"
        Me.txtToPercent.Size = New System.Drawing.Size(36, 20)
        Me.txtToPercent.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(183, 45)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(13, 14)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "a"
        '
        'txtIncrement
        '
        Me.txtIncrement.Location = New System.Drawing.Point(280, 41)
        Me.txtIncrement.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtIncrement.Name = "txtIncrement"
        Me.txtIncrement.Size = New System.Drawing.Size(36, 20)
        Me.txtIncrement.TabIndex = 4
        Me.txtIncrement.Text = "1"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(268, 21)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 14)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Incremento"
        '
        'DGrid1
        '
        Me.DGrid1.AllowUserToAddRows = False
        Me.DGrid1.AllowUserToDeleteRows = False
        Me.DGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGrid1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGrid1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGrid1.DefaultCellStyle = DataGridViewCellStyle27
        Me.DGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGrid1.Location = New System.Drawing.Point(10, 83)
        Me.DGrid1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.DGrid1.Name = "DGrid1"
        Me.DGrid1.ReadOnly = True
        DataGridViewCellStyle23.Alignment = System.Windows.Forms.DataGridViewContentAlignment.TopCenter
        DataGridViewCellStyle23.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle23.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle23.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle23.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle23.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle23.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle23
        Me.DGrid1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.AutoSizeToAllHeaders
        DataGridViewCellStyle24.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGrid1.RowsDefaultCellStyle = DataGridViewCellStyle24
        Me.DGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGrid1.Size = New System.Drawing.Size(1213, 147)
        Me.DGrid1.TabIndex = 10
        '
        'optRandom
        '
        Me.optRandom.AutoSize = True
        Me.optRandom.Checked = True
        Me.optRandom.Location = New System.Drawing.Point(9, 45)
        Me.optRandom.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.optRandom.Name = "optRandom"
        Me.optRandom.Size = New System.Drawing.Size(74, 18)
        Me.optRandom.TabIndex = 16
        Me.optRandom.TabStop = True
        Me.optRandom.Text = "Aleatórios"
        Me.optRandom.UseVisualStyleBackColor = True
        '
        'optClement
        '
        Me.optClement.AutoSize = True
        Me.optClement.Location = New System.Drawing.Point(103, 19)
        Me.optClement.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.optClement.Name = "optClement"
        Me.optClement.Size = New System.Drawing.Size(88, 18)
        Me.optClement.TabIndex = 17
        Me.optClement.Text = "Prob Clèment"
        Me.optClement.UseVisualStyleBackColor = True
        '
        'cbxPercents
        '
        Me.cbxPercents.FormattingEnabled = True
        Me.cbxPercents.Location = New System.Drawing.Point(5, 6)
        Me.cbxPercents.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cbxPercents.Name = "cbxPercents"
        Me.cbxPercents.Size = New System.Drawing.Size(88, 22)
        Me.cbxPercents.TabIndex = 21
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(708, 63)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 14)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "Caudal Clement:"
        '
        'lblQClement
        '
        Me.lblQClement.AutoSize = True
        Me.lblQClement.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQClement.Location = New System.Drawing.Point(809, 63)
        Me.lblQClement.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblQClement.Name = "lblQClement"
        Me.lblQClement.Size = New System.Drawing.Size(14, 14)
        Me.lblQClement.TabIndex = 24
        Me.lblQClement.Text = "?"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(10, 236)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1213, 654)
        Me.TabControl1.TabIndex = 26
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.SplitContainer1)
        Me.TabPage1.Controls.Add(Me.cmdSave)
        Me.TabPage1.Controls.Add(Me.dGridFallos)
        Me.TabPage1.Controls.Add(Me.cbxPercents)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1205, 627)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Pressiones"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(358, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.MSChartPerfil)
        Me.SplitContainer1.Size = New System.Drawing.Size(841, 614)
        Me.SplitContainer1.SplitterDistance = 347
        Me.SplitContainer1.TabIndex = 29
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.Chart1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.Chart2)
        Me.SplitContainer2.Size = New System.Drawing.Size(841, 347)
        Me.SplitContainer2.SplitterDistance = 417
        Me.SplitContainer2.TabIndex = 0
        '
        'Chart1
        '
        Me.Chart1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chart1.BackColor = System.Drawing.SystemColors.Control
        ChartArea1.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Horizontal
        ChartArea1.AxisX.IsLabelAutoFit = False
        ChartArea1.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisX.Maximum = 1.0R
        ChartArea1.AxisX.Minimum = 0.0R
        ChartArea1.AxisX.Title = "1 / Fiabilidad"
        ChartArea1.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea1.AxisX2.Interval = 0.2R
        ChartArea1.AxisX2.IsLabelAutoFit = False
        ChartArea1.AxisX2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX2.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY.IsLabelAutoFit = False
        ChartArea1.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY.Maximum = 1.0R
        ChartArea1.AxisY.Minimum = 0.0R
        ChartArea1.AxisY.MinorGrid.Enabled = True
        ChartArea1.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea1.AxisY.Title = "Deficit de Presión Relativo"
        ChartArea1.AxisY2.IsLabelAutoFit = False
        ChartArea1.AxisY2.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisY2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY2.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY2.Title = "Fallos"
        ChartArea1.Name = "ChartAreaGeneral"
        Me.Chart1.ChartAreas.Add(ChartArea1)
        Me.Chart1.Cursor = System.Windows.Forms.Cursors.Cross
        Me.Chart1.Location = New System.Drawing.Point(5, 3)
        Me.Chart1.Name = "Chart1"
        Me.Chart1.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.Chart1.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.LightCoral, System.Drawing.Color.Red, System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))}
        Series9.ChartArea = "ChartAreaGeneral"
        Series9.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series9.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series9.Name = "Defict (%)"
        Series9.ShadowOffset = 2
        Series9.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Series14.ChartArea = "ChartAreaGeneral"
        Series14.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
        Series14.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series14.IsVisibleInLegend = False
        Series14.Name = "Zona_"
        Series14.ShadowOffset = 2
        Series14.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Me.Chart1.Series.Add(Series9)
        Me.Chart1.Series.Add(Series14)
        Me.Chart1.Size = New System.Drawing.Size(409, 341)
        Me.Chart1.TabIndex = 27
        Me.Chart1.Text = "Chart1"
        Me.Chart1.Visible = False
        '
        'Chart2
        '
        Me.Chart2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Chart2.BackColor = System.Drawing.SystemColors.Control
        ChartArea8.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Horizontal
        ChartArea8.AxisX.IsLabelAutoFit = False
        ChartArea8.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea8.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea8.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea8.AxisX.Maximum = 1.0R
        ChartArea8.AxisX.Minimum = 0.0R
        ChartArea8.AxisX.Title = "1 / Fiabilidad"
        ChartArea8.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea8.AxisX2.Interval = 0.2R
        ChartArea8.AxisX2.IsLabelAutoFit = False
        ChartArea8.AxisX2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea8.AxisX2.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea8.AxisY.IsLabelAutoFit = False
        ChartArea8.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea8.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea8.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea8.AxisY.Minimum = 0.0R
        ChartArea8.AxisY.MinorGrid.Enabled = True
        ChartArea8.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea8.AxisY.Title = "Deficit Presión (m)"
        ChartArea8.AxisY2.IsLabelAutoFit = False
        ChartArea8.AxisY2.LabelAutoFitMaxFontSize = 8
        ChartArea8.AxisY2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea8.AxisY2.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea8.AxisY2.Title = "Fallos"
        ChartArea8.Name = "ChartAreaGeneral"
        Me.Chart2.ChartAreas.Add(ChartArea8)
        Me.Chart2.Cursor = System.Windows.Forms.Cursors.Cross
        Me.Chart2.Location = New System.Drawing.Point(3, 3)
        Me.Chart2.Name = "Chart2"
        Me.Chart2.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.Chart2.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.LightCoral, System.Drawing.Color.Red, System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))}
        Series15.ChartArea = "ChartAreaGeneral"
        Series15.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series15.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series15.Name = "Defict (m)"
        Series15.ShadowOffset = 2
        Series15.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Series16.ChartArea = "ChartAreaGeneral"
        Series16.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
        Series16.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series16.IsVisibleInLegend = False
        Series16.Name = "Zona_"
        Series16.ShadowOffset = 2
        Series16.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Me.Chart2.Series.Add(Series15)
        Me.Chart2.Series.Add(Series16)
        Me.Chart2.Size = New System.Drawing.Size(414, 341)
        Me.Chart2.TabIndex = 28
        Me.Chart2.Text = "Chart1"
        Me.Chart2.Visible = False
        '
        'MSChartPerfil
        '
        Me.MSChartPerfil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSChartPerfil.BackColor = System.Drawing.SystemColors.Control
        ChartArea2.AxisX.IsLabelAutoFit = False
        ChartArea2.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea2.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea2.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea2.AxisX.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonFace
        ChartArea2.AxisX.Title = "Iteración"
        ChartArea2.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea2.AxisY.IsLabelAutoFit = False
        ChartArea2.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea2.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea2.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea2.AxisY.MinorGrid.Enabled = True
        ChartArea2.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonFace
        ChartArea2.AxisY.Title = "Presión (m)"
        ChartArea2.AxisY2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea2.CursorX.AutoScroll = False
        ChartArea2.Name = "ChartArea2"
        ChartArea2.ShadowOffset = 5
        Me.MSChartPerfil.ChartAreas.Add(ChartArea2)
        Me.MSChartPerfil.Cursor = System.Windows.Forms.Cursors.Cross
        Legend8.Alignment = System.Drawing.StringAlignment.Center
        Legend8.DockedToChartArea = "ChartArea2"
        Legend8.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend8.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Legend8.IsDockedInsideChartArea = False
        Legend8.IsTextAutoFit = False
        Legend8.LegendStyle = System.Windows.Forms.DataVisualization.Charting.LegendStyle.Row
        Legend8.Name = "Legend2"
        Legend8.TitleFont = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MSChartPerfil.Legends.Add(Legend8)
        Me.MSChartPerfil.Location = New System.Drawing.Point(5, 3)
        Me.MSChartPerfil.Name = "MSChartPerfil"
        Me.MSChartPerfil.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.MSChartPerfil.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.LightCoral, System.Drawing.Color.Red, System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))}
        Series10.ChartArea = "ChartArea2"
        Series10.IsVisibleInLegend = False
        Series10.LabelToolTip = "s"
        Series10.Legend = "Legend2"
        Series10.Name = "Series4"
        Series11.ChartArea = "ChartArea2"
        Series11.IsVisibleInLegend = False
        Series11.Legend = "Legend2"
        Series11.Name = "Series5"
        Series12.ChartArea = "ChartArea2"
        Series12.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series12.Legend = "Legend2"
        Series12.Name = "Deficit"
        Series12.ShadowOffset = 2
        Series13.ChartArea = "ChartArea2"
        Series13.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series13.Font = New System.Drawing.Font("Arial", 6.0!)
        Series13.LabelToolTip = "Iter: #AXISLABEL \nDef:#VAL"
        Series13.Legend = "Legend2"
        Series13.Name = "P Min"
        Series13.SmartLabelStyle.AllowOutsidePlotArea = System.Windows.Forms.DataVisualization.Charting.LabelOutsidePlotAreaStyle.No
        Series21.ChartArea = "ChartArea2"
        Series21.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Line
        Series21.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series21.Legend = "Legend2"
        Series21.Name = "Presión Dinámica"
        Me.MSChartPerfil.Series.Add(Series10)
        Me.MSChartPerfil.Series.Add(Series11)
        Me.MSChartPerfil.Series.Add(Series12)
        Me.MSChartPerfil.Series.Add(Series13)
        Me.MSChartPerfil.Series.Add(Series21)
        Me.MSChartPerfil.Size = New System.Drawing.Size(833, 257)
        Me.MSChartPerfil.TabIndex = 24
        Me.MSChartPerfil.Text = "Chart1"
        '
        'cmdSave
        '
        Me.cmdSave.Location = New System.Drawing.Point(288, 4)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(67, 24)
        Me.cmdSave.TabIndex = 23
        Me.cmdSave.Text = "Excel"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'dGridFallos
        '
        Me.dGridFallos.AllowUserToAddRows = False
        Me.dGridFallos.AllowUserToDeleteRows = False
        Me.dGridFallos.AllowUserToOrderColumns = True
        Me.dGridFallos.AllowUserToResizeColumns = False
        Me.dGridFallos.AllowUserToResizeRows = False
        Me.dGridFallos.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dGridFallos.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dGridFallos.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dGridFallos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dGridFallos.ColumnHeadersHeight = 18
        Me.dGridFallos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dGridFallos.Location = New System.Drawing.Point(5, 34)
        Me.dGridFallos.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dGridFallos.Name = "dGridFallos"
        Me.dGridFallos.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dGridFallos.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dGridFallos.RowHeadersVisible = False
        Me.dGridFallos.RowHeadersWidth = 60
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dGridFallos.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.dGridFallos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGridFallos.Size = New System.Drawing.Size(350, 587)
        Me.dGridFallos.TabIndex = 14
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.CheckBox2)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txtC1)
        Me.TabPage2.Controls.Add(Me.txtB1)
        Me.TabPage2.Controls.Add(Me.txtA1)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.Button1)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.cbxEB)
        Me.TabPage2.Controls.Add(Me.dGridQH)
        Me.TabPage2.Controls.Add(Me.MSChartQH)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1205, 627)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Demanda Sistema"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Arial", 5.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(363, 10)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(8, 7)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "2"
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(508, 11)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(15, 14)
        Me.CheckBox2.TabIndex = 36
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(437, 11)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(22, 14)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "x +"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(356, 11)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(25, 14)
        Me.Label8.TabIndex = 33
        Me.Label8.Text = "x  +"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(278, 11)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(22, 14)
        Me.Label7.TabIndex = 32
        Me.Label7.Text = "y ="
        '
        'txtC1
        '
        Me.txtC1.Location = New System.Drawing.Point(460, 8)
        Me.txtC1.Name = "txtC1"
        Me.txtC1.Size = New System.Drawing.Size(38, 20)
        Me.txtC1.TabIndex = 31
        '
        'txtB1
        '
        Me.txtB1.Location = New System.Drawing.Point(382, 8)
        Me.txtB1.Name = "txtB1"
        Me.txtB1.Size = New System.Drawing.Size(52, 20)
        Me.txtB1.TabIndex = 30
        '
        'txtA1
        '
        Me.txtA1.Location = New System.Drawing.Point(302, 8)
        Me.txtA1.Name = "txtA1"
        Me.txtA1.Size = New System.Drawing.Size(52, 20)
        Me.txtA1.TabIndex = 29
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(1100, 8)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(88, 23)
        Me.Button2.TabIndex = 27
        Me.Button2.Text = "Promedios Pressiones por Hidrante"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(205, 6)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(57, 24)
        Me.Button1.TabIndex = 28
        Me.Button1.Text = "Excel"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 10)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(104, 14)
        Me.Label6.TabIndex = 27
        Me.Label6.Text = "Seleccione Nodo EB"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbxEB
        '
        Me.cbxEB.FormattingEnabled = True
        Me.cbxEB.Location = New System.Drawing.Point(116, 7)
        Me.cbxEB.Name = "cbxEB"
        Me.cbxEB.Size = New System.Drawing.Size(84, 22)
        Me.cbxEB.TabIndex = 26
        '
        'dGridQH
        '
        Me.dGridQH.AllowUserToAddRows = False
        Me.dGridQH.AllowUserToDeleteRows = False
        Me.dGridQH.AllowUserToOrderColumns = True
        Me.dGridQH.AllowUserToResizeColumns = False
        Me.dGridQH.AllowUserToResizeRows = False
        Me.dGridQH.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.dGridQH.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dGridQH.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.dGridQH.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dGridQH.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.dGridQH.ColumnHeadersHeight = 18
        Me.dGridQH.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dGridQH.Location = New System.Drawing.Point(3, 36)
        Me.dGridQH.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.dGridQH.Name = "dGridQH"
        Me.dGridQH.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dGridQH.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.dGridQH.RowHeadersVisible = False
        Me.dGridQH.RowHeadersWidth = 60
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dGridQH.RowsDefaultCellStyle = DataGridViewCellStyle7
        Me.dGridQH.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dGridQH.Size = New System.Drawing.Size(259, 502)
        Me.dGridQH.TabIndex = 22
        '
        'MSChartQH
        '
        Me.MSChartQH.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSChartQH.BackColor = System.Drawing.SystemColors.ButtonFace
        ChartArea3.AxisX.IsLabelAutoFit = False
        ChartArea3.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea3.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea3.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea3.AxisX.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea3.AxisX.Title = "Q (l/s)"
        ChartArea3.AxisX2.IsLabelAutoFit = False
        ChartArea3.AxisX2.LabelAutoFitMaxFontSize = 8
        ChartArea3.AxisX2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea3.AxisY.IsLabelAutoFit = False
        ChartArea3.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea3.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea3.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea3.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea3.AxisY.Title = "H (m)"
        ChartArea3.AxisY2.IsLabelAutoFit = False
        ChartArea3.AxisY2.LabelAutoFitMaxFontSize = 8
        ChartArea3.AxisY2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea3.Name = "ChartArea1"
        ChartArea3.ShadowOffset = 5
        Me.MSChartQH.ChartAreas.Add(ChartArea3)
        Me.MSChartQH.Cursor = System.Windows.Forms.Cursors.Cross
        Legend7.Alignment = System.Drawing.StringAlignment.Center
        Legend7.Docking = System.Windows.Forms.DataVisualization.Charting.Docking.Top
        Legend7.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Legend7.IsTextAutoFit = False
        Legend7.Name = "Legend1"
        Me.MSChartQH.Legends.Add(Legend7)
        Me.MSChartQH.Location = New System.Drawing.Point(267, 36)
        Me.MSChartQH.Name = "MSChartQH"
        Series17.ChartArea = "ChartArea1"
        Series17.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series17.Legend = "Legend1"
        Series17.MarkerSize = 3
        Series17.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Circle
        Series17.Name = "Tomas Q/H"
        Series17.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Series18.ChartArea = "ChartArea1"
        Series18.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series18.Font = New System.Drawing.Font("Arial Narrow", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series18.Legend = "Legend1"
        Series18.MarkerSize = 8
        Series18.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Square
        Series18.Name = "Consigna Media"
        Series19.ChartArea = "ChartArea1"
        Series19.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Point
        Series19.Font = New System.Drawing.Font("Arial Narrow", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series19.Legend = "Legend1"
        Series19.MarkerBorderWidth = 3
        Series19.MarkerColor = System.Drawing.Color.Red
        Series19.MarkerStyle = System.Windows.Forms.DataVisualization.Charting.MarkerStyle.Square
        Series19.Name = "Consigna Maxima"
        Series20.ChartArea = "ChartArea1"
        Series20.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.Spline
        Series20.Legend = "Legend1"
        Series20.MarkerColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Series20.Name = "Curva Consigna Media"
        Me.MSChartQH.Series.Add(Series17)
        Me.MSChartQH.Series.Add(Series18)
        Me.MSChartQH.Series.Add(Series19)
        Me.MSChartQH.Series.Add(Series20)
        Me.MSChartQH.Size = New System.Drawing.Size(921, 502)
        Me.MSChartQH.TabIndex = 38
        Me.MSChartQH.Text = "Chart1"
        '
        'OptPmin
        '
        Me.OptPmin.AutoSize = True
        Me.OptPmin.Checked = True
        Me.OptPmin.Location = New System.Drawing.Point(9, 15)
        Me.OptPmin.Name = "OptPmin"
        Me.OptPmin.Size = New System.Drawing.Size(47, 18)
        Me.OptPmin.TabIndex = 27
        Me.OptPmin.TabStop = True
        Me.OptPmin.Text = "PMin"
        Me.OptPmin.UseVisualStyleBackColor = True
        '
        'optPminauto
        '
        Me.optPminauto.AutoSize = True
        Me.optPminauto.Location = New System.Drawing.Point(9, 42)
        Me.optPminauto.Name = "optPminauto"
        Me.optPminauto.Size = New System.Drawing.Size(70, 18)
        Me.optPminauto.TabIndex = 28
        Me.optPminauto.Text = "PMinAuto"
        Me.optPminauto.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.optHydrogen)
        Me.GroupBox1.Controls.Add(Me.optTurnos)
        Me.GroupBox1.Controls.Add(Me.optRandom)
        Me.GroupBox1.Controls.Add(Me.optClement)
        Me.GroupBox1.Location = New System.Drawing.Point(10, 4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(205, 76)
        Me.GroupBox1.TabIndex = 29
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Critério de apertura de tomas"
        '
        'optHydrogen
        '
        Me.optHydrogen.AutoSize = True
        Me.optHydrogen.Location = New System.Drawing.Point(103, 49)
        Me.optHydrogen.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.optHydrogen.Name = "optHydrogen"
        Me.optHydrogen.Size = New System.Drawing.Size(72, 18)
        Me.optHydrogen.TabIndex = 19
        Me.optHydrogen.Text = "Hydrogen"
        Me.optHydrogen.UseVisualStyleBackColor = True
        '
        'optTurnos
        '
        Me.optTurnos.AutoSize = True
        Me.optTurnos.Location = New System.Drawing.Point(9, 18)
        Me.optTurnos.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.optTurnos.Name = "optTurnos"
        Me.optTurnos.Size = New System.Drawing.Size(59, 18)
        Me.optTurnos.TabIndex = 18
        Me.optTurnos.Text = "Turnos"
        Me.optTurnos.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.OptPmin)
        Me.GroupBox2.Controls.Add(Me.optPminauto)
        Me.GroupBox2.Location = New System.Drawing.Point(606, 7)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(97, 73)
        Me.GroupBox2.TabIndex = 30
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Criterio Fallo"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.Label2)
        Me.GroupBox3.Controls.Add(Me.txFromtPercent)
        Me.GroupBox3.Controls.Add(Me.txtToPercent)
        Me.GroupBox3.Controls.Add(Me.txtNIter)
        Me.GroupBox3.Controls.Add(Me.txtIncrement)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Location = New System.Drawing.Point(254, 7)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(346, 73)
        Me.GroupBox3.TabIndex = 31
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Nº de Simulaciones"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(120, 44)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(19, 14)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "de"
        '
        'chkUseCobTotal
        '
        Me.chkUseCobTotal.AutoSize = True
        Me.chkUseCobTotal.Checked = True
        Me.chkUseCobTotal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseCobTotal.Location = New System.Drawing.Point(708, 34)
        Me.chkUseCobTotal.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.chkUseCobTotal.Name = "chkUseCobTotal"
        Me.chkUseCobTotal.Size = New System.Drawing.Size(324, 18)
        Me.chkUseCobTotal.TabIndex = 32
        Me.chkUseCobTotal.Text = "Limitar Caudal de la toma a la pluviometria del sistema de riego"
        Me.chkUseCobTotal.UseVisualStyleBackColor = True
        '
        'ChkDiopram
        '
        Me.ChkDiopram.AutoSize = True
        Me.ChkDiopram.Location = New System.Drawing.Point(819, 14)
        Me.ChkDiopram.Name = "ChkDiopram"
        Me.ChkDiopram.Size = New System.Drawing.Size(114, 18)
        Me.ChkDiopram.TabIndex = 33
        Me.ChkDiopram.Text = "Abrir en DIOPRAM"
        Me.ChkDiopram.UseVisualStyleBackColor = True
        '
        'optAvg
        '
        Me.optAvg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optAvg.AutoSize = True
        Me.optAvg.Checked = True
        Me.optAvg.Location = New System.Drawing.Point(1087, 235)
        Me.optAvg.Name = "optAvg"
        Me.optAvg.Size = New System.Drawing.Size(59, 18)
        Me.optAvg.TabIndex = 29
        Me.optAvg.TabStop = True
        Me.optAvg.Text = "Medios"
        Me.optAvg.UseVisualStyleBackColor = True
        '
        'optMax
        '
        Me.optMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.optMax.AutoSize = True
        Me.optMax.Location = New System.Drawing.Point(1150, 235)
        Me.optMax.Name = "optMax"
        Me.optMax.Size = New System.Drawing.Size(67, 18)
        Me.optMax.TabIndex = 30
        Me.optMax.Text = "Máximos"
        Me.optMax.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1000, 237)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 14)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Grafiar valores:"
        '
        'frmENSimul
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1234, 891)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.optMax)
        Me.Controls.Add(Me.ChkDiopram)
        Me.Controls.Add(Me.optAvg)
        Me.Controls.Add(Me.chkUseCobTotal)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblQClement)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.DGrid1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmENSimul"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Simulador de Escenarios de Demanda"
        CType(Me.DGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.Chart1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Chart2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSChartPerfil, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dGridFallos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dGridQH, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.MSChartQH, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents txtNIter As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txFromtPercent As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents txtToPercent As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtIncrement As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents optRandom As System.Windows.Forms.RadioButton
    Friend WithEvents optClement As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblQClement As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Chart1 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents Chart2 As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtC1 As System.Windows.Forms.TextBox
    Friend WithEvents txtB1 As System.Windows.Forms.TextBox
    Friend WithEvents txtA1 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents dGridQH As System.Windows.Forms.DataGridView
    Friend WithEvents OptPmin As System.Windows.Forms.RadioButton
    Friend WithEvents optPminauto As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents optHydrogen As System.Windows.Forms.RadioButton
    Friend WithEvents optTurnos As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents chkUseCobTotal As System.Windows.Forms.CheckBox
    Friend WithEvents ChkDiopram As System.Windows.Forms.CheckBox
    Friend WithEvents optAvg As System.Windows.Forms.RadioButton
    Friend WithEvents optMax As System.Windows.Forms.RadioButton
    Friend WithEvents Label12 As System.Windows.Forms.Label
End Class
