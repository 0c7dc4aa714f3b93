<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPanelControl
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
        Dim DataGridViewCellStyle33 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle34 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle35 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle36 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle37 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle38 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle39 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle43 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim ChartArea4 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Series6 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim DataGridViewCellStyle44 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle45 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle46 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdExport = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.cmdIMPORTAR = New System.Windows.Forms.Button()
        Me.chkFiltra3 = New System.Windows.Forms.CheckBox()
        Me.cmdExportEPANET = New System.Windows.Forms.Button()
        Me.cmdEPANET = New System.Windows.Forms.Button()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ChkFiltraPar = New System.Windows.Forms.CheckBox()
        Me.chkVerDesconectadas = New System.Windows.Forms.CheckBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button23 = New System.Windows.Forms.Button()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button21 = New System.Windows.Forms.Button()
        Me.txtUSLength = New System.Windows.Forms.TextBox()
        Me.txtNode = New System.Windows.Forms.TextBox()
        Me.Button20 = New System.Windows.Forms.Button()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button19 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button14 = New System.Windows.Forms.Button()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox15 = New System.Windows.Forms.CheckBox()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CheckBox20 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.cmdCalcular = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.optLDs = New System.Windows.Forms.RadioButton()
        Me.CheckBox19 = New System.Windows.Forms.CheckBox()
        Me.optV = New System.Windows.Forms.RadioButton()
        Me.optL = New System.Windows.Forms.RadioButton()
        Me.optJ = New System.Windows.Forms.RadioButton()
        Me.optPmax = New System.Windows.Forms.RadioButton()
        Me.CheckBox18 = New System.Windows.Forms.CheckBox()
        Me.CheckBox17 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox14 = New System.Windows.Forms.CheckBox()
        Me.CheckBox13 = New System.Windows.Forms.CheckBox()
        Me.CheckBox16 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CheckBox12 = New System.Windows.Forms.CheckBox()
        Me.optPmin = New System.Windows.Forms.RadioButton()
        Me.txtdZBassa = New System.Windows.Forms.TextBox()
        Me.optPdin = New System.Windows.Forms.RadioButton()
        Me.optSetPminAuto = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optSetPmin = New System.Windows.Forms.RadioButton()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DGridDotaciones = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.chkVerTodas = New System.Windows.Forms.CheckBox()
        Me.cmdGraphic = New System.Windows.Forms.Button()
        Me.cmdEditar = New System.Windows.Forms.Button()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.lstIDRegs = New System.Windows.Forms.ListBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdGuardar = New System.Windows.Forms.Button()
        Me.DGridPatrones = New System.Windows.Forms.DataGridView()
        Me.OBJECTID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_REG = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ID_Dot = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Mes = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.CFC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HRiego = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DRiego = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DotMenor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ClassArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DotMayor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PEmisor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HEmisor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PerdFiltroCP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PerdVHV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PerdFiltro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ErrTopo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PercPerdPar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IncArea = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QCoberturaTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.HReserva = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExplotSupMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ExplotSupMax = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.lblAlertaHidrantes = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtTotal = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtCostHidrants = New System.Windows.Forms.TextBox()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.DGridResumPatron = New System.Windows.Forms.DataGridView()
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdSaveSimul = New System.Windows.Forms.Button()
        Me.DGridSimulaciones = New System.Windows.Forms.DataGridView()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Hbassa = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Q = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column16 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Column17 = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtCostTotal = New System.Windows.Forms.TextBox()
        Me.txtCost2 = New System.Windows.Forms.TextBox()
        Me.txtCost3 = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtHi = New System.Windows.Forms.TextBox()
        Me.txtHf = New System.Windows.Forms.TextBox()
        Me.txtDPunta = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtPercent = New System.Windows.Forms.TextBox()
        Me.chkCropAsignOpt = New System.Windows.Forms.CheckBox()
        Me.cmdAssignCrops = New System.Windows.Forms.Button()
        Me.MSChartCrops = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.lstCrops = New System.Windows.Forms.CheckedListBox()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.cmdExportHydrogen = New System.Windows.Forms.Button()
        Me.DDridPatronSimul = New System.Windows.Forms.DataGridView()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DGridDotaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGridPatrones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.DGridResumPatron, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGridSimulaciones, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.MSChartCrops, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DDridPatronSimul, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdExport
        '
        Me.cmdExport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExport.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExport.Location = New System.Drawing.Point(4, 276)
        Me.cmdExport.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdExport.Name = "cmdExport"
        Me.cmdExport.Size = New System.Drawing.Size(171, 25)
        Me.cmdExport.TabIndex = 3
        Me.cmdExport.Text = "Export Diopram"
        Me.cmdExport.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 12
        Me.ListBox1.Location = New System.Drawing.Point(4, 3)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.ListBox1.Size = New System.Drawing.Size(186, 184)
        Me.ListBox1.TabIndex = 4
        '
        'cmdIMPORTAR
        '
        Me.cmdIMPORTAR.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdIMPORTAR.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdIMPORTAR.Location = New System.Drawing.Point(4, 307)
        Me.cmdIMPORTAR.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdIMPORTAR.Name = "cmdIMPORTAR"
        Me.cmdIMPORTAR.Size = New System.Drawing.Size(171, 25)
        Me.cmdIMPORTAR.TabIndex = 5
        Me.cmdIMPORTAR.Text = "Import Diopram"
        Me.cmdIMPORTAR.UseVisualStyleBackColor = True
        '
        'chkFiltra3
        '
        Me.chkFiltra3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkFiltra3.AutoSize = True
        Me.chkFiltra3.Location = New System.Drawing.Point(4, 232)
        Me.chkFiltra3.Name = "chkFiltra3"
        Me.chkFiltra3.Size = New System.Drawing.Size(96, 16)
        Me.chkFiltra3.TabIndex = 6
        Me.chkFiltra3.Text = "Ocultar Terciarias"
        Me.chkFiltra3.UseVisualStyleBackColor = True
        '
        'cmdExportEPANET
        '
        Me.cmdExportEPANET.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportEPANET.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdExportEPANET.Location = New System.Drawing.Point(4, 336)
        Me.cmdExportEPANET.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdExportEPANET.Name = "cmdExportEPANET"
        Me.cmdExportEPANET.Size = New System.Drawing.Size(171, 25)
        Me.cmdExportEPANET.TabIndex = 7
        Me.cmdExportEPANET.Text = "Export Epanet"
        Me.cmdExportEPANET.UseVisualStyleBackColor = True
        '
        'cmdEPANET
        '
        Me.cmdEPANET.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEPANET.Enabled = False
        Me.cmdEPANET.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEPANET.Location = New System.Drawing.Point(4, 367)
        Me.cmdEPANET.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdEPANET.Name = "cmdEPANET"
        Me.cmdEPANET.Size = New System.Drawing.Size(171, 25)
        Me.cmdEPANET.TabIndex = 8
        Me.cmdEPANET.Text = "Simular Epanet"
        Me.cmdEPANET.UseVisualStyleBackColor = True
        '
        'SplitContainer2
        '
        Me.SplitContainer2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ChkFiltraPar)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdEPANET)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdExportEPANET)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdExport)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkVerDesconectadas)
        Me.SplitContainer2.Panel1.Controls.Add(Me.cmdIMPORTAR)
        Me.SplitContainer2.Panel1.Controls.Add(Me.Button2)
        Me.SplitContainer2.Panel1.Controls.Add(Me.ListBox1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.chkFiltra3)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl1)
        Me.SplitContainer2.Size = New System.Drawing.Size(971, 410)
        Me.SplitContainer2.SplitterDistance = 196
        Me.SplitContainer2.TabIndex = 46
        '
        'ChkFiltraPar
        '
        Me.ChkFiltraPar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.ChkFiltraPar.AutoSize = True
        Me.ChkFiltraPar.Location = New System.Drawing.Point(4, 254)
        Me.ChkFiltraPar.Name = "ChkFiltraPar"
        Me.ChkFiltraPar.Size = New System.Drawing.Size(92, 16)
        Me.ChkFiltraPar.TabIndex = 22
        Me.ChkFiltraPar.Text = "Filtrar Parcelario"
        Me.ChkFiltraPar.UseVisualStyleBackColor = True
        '
        'chkVerDesconectadas
        '
        Me.chkVerDesconectadas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkVerDesconectadas.AutoSize = True
        Me.chkVerDesconectadas.Checked = True
        Me.chkVerDesconectadas.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkVerDesconectadas.Location = New System.Drawing.Point(4, 210)
        Me.chkVerDesconectadas.Name = "chkVerDesconectadas"
        Me.chkVerDesconectadas.Size = New System.Drawing.Size(106, 16)
        Me.chkVerDesconectadas.TabIndex = 21
        Me.chkVerDesconectadas.Text = "Ver Desconectadas"
        Me.chkVerDesconectadas.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button2.Location = New System.Drawing.Point(180, 277)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(10, 114)
        Me.Button2.TabIndex = 20
        Me.Button2.Text = ">"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(3, 3)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(765, 400)
        Me.TabControl1.TabIndex = 45
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Button23)
        Me.TabPage1.Controls.Add(Me.Button22)
        Me.TabPage1.Controls.Add(Me.Button16)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.Button21)
        Me.TabPage1.Controls.Add(Me.txtUSLength)
        Me.TabPage1.Controls.Add(Me.txtNode)
        Me.TabPage1.Controls.Add(Me.Button20)
        Me.TabPage1.Controls.Add(Me.Button18)
        Me.TabPage1.Controls.Add(Me.Button19)
        Me.TabPage1.Controls.Add(Me.Button17)
        Me.TabPage1.Controls.Add(Me.Button15)
        Me.TabPage1.Controls.Add(Me.Button14)
        Me.TabPage1.Controls.Add(Me.Button12)
        Me.TabPage1.Controls.Add(Me.TextBox2)
        Me.TabPage1.Controls.Add(Me.TextBox1)
        Me.TabPage1.Controls.Add(Me.CheckBox5)
        Me.TabPage1.Controls.Add(Me.CheckBox15)
        Me.TabPage1.Controls.Add(Me.Button8)
        Me.TabPage1.Controls.Add(Me.Button7)
        Me.TabPage1.Controls.Add(Me.CheckBox7)
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Controls.Add(Me.Button5)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.cmdCalcular)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(757, 375)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Procesos"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Button23
        '
        Me.Button23.Location = New System.Drawing.Point(251, 110)
        Me.Button23.Name = "Button23"
        Me.Button23.Size = New System.Drawing.Size(121, 23)
        Me.Button23.TabIndex = 69
        Me.Button23.Text = "L_DS"
        Me.Button23.UseVisualStyleBackColor = True
        Me.Button23.Visible = False
        '
        'Button22
        '
        Me.Button22.Location = New System.Drawing.Point(539, 319)
        Me.Button22.Name = "Button22"
        Me.Button22.Size = New System.Drawing.Size(100, 44)
        Me.Button22.TabIndex = 68
        Me.Button22.Text = "Hamony_Search"
        Me.Button22.UseVisualStyleBackColor = True
        Me.Button22.Visible = False
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(410, 321)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(86, 31)
        Me.Button16.TabIndex = 67
        Me.Button16.Text = "codificaOIds"
        Me.Button16.UseVisualStyleBackColor = True
        Me.Button16.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(93, 150)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(99, 32)
        Me.Button3.TabIndex = 66
        Me.Button3.Text = "IBER RIESGO"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button21
        '
        Me.Button21.Location = New System.Drawing.Point(251, 8)
        Me.Button21.Name = "Button21"
        Me.Button21.Size = New System.Drawing.Size(121, 38)
        Me.Button21.TabIndex = 65
        Me.Button21.Text = "CALCULAR CUDALES MENSUALES"
        Me.Button21.UseVisualStyleBackColor = True
        Me.Button21.Visible = False
        '
        'txtUSLength
        '
        Me.txtUSLength.Location = New System.Drawing.Point(378, 174)
        Me.txtUSLength.Name = "txtUSLength"
        Me.txtUSLength.Size = New System.Drawing.Size(42, 18)
        Me.txtUSLength.TabIndex = 64
        Me.txtUSLength.Visible = False
        '
        'txtNode
        '
        Me.txtNode.Location = New System.Drawing.Point(378, 150)
        Me.txtNode.Name = "txtNode"
        Me.txtNode.Size = New System.Drawing.Size(42, 18)
        Me.txtNode.TabIndex = 63
        Me.txtNode.Visible = False
        '
        'Button20
        '
        Me.Button20.Location = New System.Drawing.Point(320, 198)
        Me.Button20.Name = "Button20"
        Me.Button20.Size = New System.Drawing.Size(100, 23)
        Me.Button20.TabIndex = 62
        Me.Button20.Text = "CutUpstream"
        Me.Button20.UseVisualStyleBackColor = True
        Me.Button20.Visible = False
        '
        'Button18
        '
        Me.Button18.Location = New System.Drawing.Point(251, 52)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(121, 54)
        Me.Button18.TabIndex = 61
        Me.Button18.Text = "Python"
        Me.Button18.UseVisualStyleBackColor = True
        Me.Button18.Visible = False
        '
        'Button19
        '
        Me.Button19.Location = New System.Drawing.Point(234, 279)
        Me.Button19.Name = "Button19"
        Me.Button19.Size = New System.Drawing.Size(101, 37)
        Me.Button19.TabIndex = 60
        Me.Button19.Text = "Numerar_Red"
        Me.Button19.UseVisualStyleBackColor = True
        Me.Button19.Visible = False
        '
        'Button17
        '
        Me.Button17.Location = New System.Drawing.Point(217, 140)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(99, 38)
        Me.Button17.TabIndex = 58
        Me.Button17.Text = "DIMENSIONAR"
        Me.Button17.UseVisualStyleBackColor = True
        Me.Button17.Visible = False
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(277, 223)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(143, 40)
        Me.Button15.TabIndex = 56
        Me.Button15.Text = "codifica ramals"
        Me.Button15.UseVisualStyleBackColor = True
        Me.Button15.Visible = False
        '
        'Button14
        '
        Me.Button14.Location = New System.Drawing.Point(107, 225)
        Me.Button14.Name = "Button14"
        Me.Button14.Size = New System.Drawing.Size(130, 38)
        Me.Button14.TabIndex = 55
        Me.Button14.Text = "DIBUJA CONO"
        Me.Button14.UseVisualStyleBackColor = True
        Me.Button14.Visible = False
        '
        'Button12
        '
        Me.Button12.Location = New System.Drawing.Point(107, 184)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(104, 38)
        Me.Button12.TabIndex = 54
        Me.Button12.Text = "Memory Raster"
        Me.Button12.UseVisualStyleBackColor = True
        Me.Button12.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(107, 288)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(31, 18)
        Me.TextBox2.TabIndex = 46
        Me.TextBox2.Text = "3"
        Me.TextBox2.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(107, 311)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(32, 18)
        Me.TextBox1.TabIndex = 45
        Me.TextBox1.Text = "10000"
        Me.TextBox1.Visible = False
        '
        'CheckBox5
        '
        Me.CheckBox5.AutoSize = True
        Me.CheckBox5.Enabled = False
        Me.CheckBox5.Location = New System.Drawing.Point(186, 344)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(193, 16)
        Me.CheckBox5.TabIndex = 4
        Me.CheckBox5.Text = "Crea capa de Puntos Lejanos (Puntos L)"
        Me.CheckBox5.UseVisualStyleBackColor = True
        Me.CheckBox5.Visible = False
        '
        'CheckBox15
        '
        Me.CheckBox15.AutoSize = True
        Me.CheckBox15.Enabled = False
        Me.CheckBox15.Location = New System.Drawing.Point(12, 272)
        Me.CheckBox15.Name = "CheckBox15"
        Me.CheckBox15.Size = New System.Drawing.Size(173, 16)
        Me.CheckBox15.TabIndex = 11
        Me.CheckBox15.Text = "Actualiza coordenadas de Hidrantes"
        Me.CheckBox15.UseVisualStyleBackColor = True
        Me.CheckBox15.Visible = False
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(12, 155)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(75, 23)
        Me.Button8.TabIndex = 52
        Me.Button8.Text = "Envelopes"
        Me.Button8.UseVisualStyleBackColor = True
        Me.Button8.Visible = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(12, 213)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(75, 23)
        Me.Button7.TabIndex = 51
        Me.Button7.Text = "Raster_IDPAR"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'CheckBox7
        '
        Me.CheckBox7.AutoSize = True
        Me.CheckBox7.Location = New System.Drawing.Point(186, 327)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(159, 16)
        Me.CheckBox7.TabIndex = 5
        Me.CheckBox7.Text = "Actualiza Coordenadas Puntos L"
        Me.CheckBox7.UseVisualStyleBackColor = True
        Me.CheckBox7.Visible = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(12, 184)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(75, 23)
        Me.Button6.TabIndex = 50
        Me.Button6.Text = "Raster_IDHID"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(12, 240)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 49
        Me.Button5.Text = "BuscaPuntoZ"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(147, 291)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(72, 12)
        Me.Label5.TabIndex = 48
        Me.Label5.Text = "maxConexiones"
        Me.Label5.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(147, 314)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 12)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "L max"
        Me.Label4.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(24, 309)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 44
        Me.Button4.Text = "Crear Grafo"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.CheckBox20)
        Me.GroupBox2.Controls.Add(Me.CheckBox2)
        Me.GroupBox2.Controls.Add(Me.CheckBox3)
        Me.GroupBox2.Controls.Add(Me.CheckBox9)
        Me.GroupBox2.Controls.Add(Me.CheckBox4)
        Me.GroupBox2.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(218, 128)
        Me.GroupBox2.TabIndex = 39
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Estructurales"
        '
        'CheckBox20
        '
        Me.CheckBox20.AutoSize = True
        Me.CheckBox20.Location = New System.Drawing.Point(6, 108)
        Me.CheckBox20.Name = "CheckBox20"
        Me.CheckBox20.Size = New System.Drawing.Size(90, 16)
        Me.CheckBox20.TabIndex = 30
        Me.CheckBox20.Text = "Renumerar Red"
        Me.CheckBox20.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.AutoSize = True
        Me.CheckBox2.Location = New System.Drawing.Point(6, 19)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(158, 16)
        Me.CheckBox2.TabIndex = 27
        Me.CheckBox2.Text = "Arreglar estructura de GEO.mdb"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.AutoSize = True
        Me.CheckBox3.Location = New System.Drawing.Point(6, 43)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(126, 16)
        Me.CheckBox3.TabIndex = 28
        Me.CheckBox3.Text = "Inicializar Capa Parcelas"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.AutoSize = True
        Me.CheckBox9.Location = New System.Drawing.Point(6, 65)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(201, 16)
        Me.CheckBox9.TabIndex = 9
        Me.CheckBox9.Text = "Crea capas Agrupaciones y Explotaciones"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.AutoSize = True
        Me.CheckBox4.Location = New System.Drawing.Point(6, 87)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(103, 16)
        Me.CheckBox4.TabIndex = 29
        Me.CheckBox4.Text = "Calcular Area Neta"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'cmdCalcular
        '
        Me.cmdCalcular.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCalcular.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalcular.Location = New System.Drawing.Point(668, 338)
        Me.cmdCalcular.Name = "cmdCalcular"
        Me.cmdCalcular.Size = New System.Drawing.Size(75, 25)
        Me.cmdCalcular.TabIndex = 37
        Me.cmdCalcular.Text = "EJECUTAR"
        Me.cmdCalcular.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.optLDs)
        Me.GroupBox1.Controls.Add(Me.CheckBox19)
        Me.GroupBox1.Controls.Add(Me.optV)
        Me.GroupBox1.Controls.Add(Me.optL)
        Me.GroupBox1.Controls.Add(Me.optJ)
        Me.GroupBox1.Controls.Add(Me.optPmax)
        Me.GroupBox1.Controls.Add(Me.CheckBox18)
        Me.GroupBox1.Controls.Add(Me.CheckBox17)
        Me.GroupBox1.Controls.Add(Me.CheckBox10)
        Me.GroupBox1.Controls.Add(Me.CheckBox14)
        Me.GroupBox1.Controls.Add(Me.CheckBox13)
        Me.GroupBox1.Controls.Add(Me.CheckBox16)
        Me.GroupBox1.Controls.Add(Me.CheckBox8)
        Me.GroupBox1.Controls.Add(Me.CheckBox6)
        Me.GroupBox1.Controls.Add(Me.CheckBox1)
        Me.GroupBox1.Controls.Add(Me.CheckBox12)
        Me.GroupBox1.Controls.Add(Me.optPmin)
        Me.GroupBox1.Controls.Add(Me.txtdZBassa)
        Me.GroupBox1.Controls.Add(Me.optPdin)
        Me.GroupBox1.Controls.Add(Me.optSetPminAuto)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.optSetPmin)
        Me.GroupBox1.Controls.Add(Me.CheckBox11)
        Me.GroupBox1.Enabled = False
        Me.GroupBox1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(464, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(286, 295)
        Me.GroupBox1.TabIndex = 38
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Ajustes Modelo (por Red)"
        '
        'optLDs
        '
        Me.optLDs.AutoSize = True
        Me.optLDs.Location = New System.Drawing.Point(252, 192)
        Me.optLDs.Name = "optLDs"
        Me.optLDs.Size = New System.Drawing.Size(38, 16)
        Me.optLDs.TabIndex = 35
        Me.optLDs.Text = "Lds"
        Me.optLDs.UseVisualStyleBackColor = True
        '
        'CheckBox19
        '
        Me.CheckBox19.AutoSize = True
        Me.CheckBox19.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox19.Location = New System.Drawing.Point(5, 214)
        Me.CheckBox19.Name = "CheckBox19"
        Me.CheckBox19.Size = New System.Drawing.Size(129, 15)
        Me.CheckBox19.TabIndex = 34
        Me.CheckBox19.Text = "Analizar telescopicidad"
        Me.CheckBox19.UseVisualStyleBackColor = True
        '
        'optV
        '
        Me.optV.AutoSize = True
        Me.optV.Location = New System.Drawing.Point(213, 192)
        Me.optV.Name = "optV"
        Me.optV.Size = New System.Drawing.Size(36, 16)
        Me.optV.TabIndex = 33
        Me.optV.Text = "Vel"
        Me.optV.UseVisualStyleBackColor = True
        '
        'optL
        '
        Me.optL.AutoSize = True
        Me.optL.Location = New System.Drawing.Point(179, 192)
        Me.optL.Name = "optL"
        Me.optL.Size = New System.Drawing.Size(38, 16)
        Me.optL.TabIndex = 32
        Me.optL.Text = "Lus"
        Me.optL.UseVisualStyleBackColor = True
        '
        'optJ
        '
        Me.optJ.AutoSize = True
        Me.optJ.Location = New System.Drawing.Point(147, 192)
        Me.optJ.Name = "optJ"
        Me.optJ.Size = New System.Drawing.Size(28, 16)
        Me.optJ.TabIndex = 31
        Me.optJ.Text = "J"
        Me.optJ.UseVisualStyleBackColor = True
        '
        'optPmax
        '
        Me.optPmax.AutoSize = True
        Me.optPmax.Location = New System.Drawing.Point(102, 192)
        Me.optPmax.Name = "optPmax"
        Me.optPmax.Size = New System.Drawing.Size(46, 16)
        Me.optPmax.TabIndex = 30
        Me.optPmax.Text = "PMax"
        Me.optPmax.UseVisualStyleBackColor = True
        '
        'CheckBox18
        '
        Me.CheckBox18.AutoSize = True
        Me.CheckBox18.Location = New System.Drawing.Point(5, 171)
        Me.CheckBox18.Name = "CheckBox18"
        Me.CheckBox18.Size = New System.Drawing.Size(131, 16)
        Me.CheckBox18.TabIndex = 29
        Me.CheckBox18.Text = "Ajustar dH en nodos VRP"
        Me.CheckBox18.UseVisualStyleBackColor = True
        '
        'CheckBox17
        '
        Me.CheckBox17.AutoSize = True
        Me.CheckBox17.Location = New System.Drawing.Point(5, 249)
        Me.CheckBox17.Name = "CheckBox17"
        Me.CheckBox17.Size = New System.Drawing.Size(170, 16)
        Me.CheckBox17.TabIndex = 12
        Me.CheckBox17.Text = "Crea Hidrantes desde Capa Nodos"
        Me.CheckBox17.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.AutoSize = True
        Me.CheckBox10.Location = New System.Drawing.Point(5, 271)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(155, 16)
        Me.CheckBox10.TabIndex = 10
        Me.CheckBox10.Text = "Dimensiona Hidrantes y Tomas"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox14
        '
        Me.CheckBox14.AutoSize = True
        Me.CheckBox14.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox14.Location = New System.Drawing.Point(6, 151)
        Me.CheckBox14.Name = "CheckBox14"
        Me.CheckBox14.Size = New System.Drawing.Size(153, 16)
        Me.CheckBox14.TabIndex = 19
        Me.CheckBox14.Text = "Calcular Presiónes Disponibles"
        Me.CheckBox14.UseVisualStyleBackColor = True
        '
        'CheckBox13
        '
        Me.CheckBox13.AutoSize = True
        Me.CheckBox13.Font = New System.Drawing.Font("Arial", 6.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox13.Location = New System.Drawing.Point(6, 88)
        Me.CheckBox13.Name = "CheckBox13"
        Me.CheckBox13.Size = New System.Drawing.Size(207, 15)
        Me.CheckBox13.TabIndex = 18
        Me.CheckBox13.Text = "Crea capa de Puntos Críticos (Puntos Z)"
        Me.CheckBox13.UseVisualStyleBackColor = True
        '
        'CheckBox16
        '
        Me.CheckBox16.AutoSize = True
        Me.CheckBox16.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox16.Location = New System.Drawing.Point(5, 193)
        Me.CheckBox16.Name = "CheckBox16"
        Me.CheckBox16.Size = New System.Drawing.Size(100, 16)
        Me.CheckBox16.TabIndex = 22
        Me.CheckBox16.Text = "Estudiar Criticidad"
        Me.CheckBox16.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.AutoSize = True
        Me.CheckBox8.Location = New System.Drawing.Point(6, 66)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(160, 16)
        Me.CheckBox8.TabIndex = 6
        Me.CheckBox8.Text = "Actualiza Coordenadas Puntos Z"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.AutoSize = True
        Me.CheckBox6.Location = New System.Drawing.Point(6, 22)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(139, 16)
        Me.CheckBox6.TabIndex = 3
        Me.CheckBox6.Text = "Codificar Parcelas con Red"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(6, 44)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(149, 16)
        Me.CheckBox1.TabIndex = 8
        Me.CheckBox1.Text = "Actualiza Coordenadas Nodos"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'CheckBox12
        '
        Me.CheckBox12.AutoSize = True
        Me.CheckBox12.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox12.Location = New System.Drawing.Point(6, 129)
        Me.CheckBox12.Name = "CheckBox12"
        Me.CheckBox12.Size = New System.Drawing.Size(191, 16)
        Me.CheckBox12.TabIndex = 14
        Me.CheckBox12.Text = "Ajustar PMin segun dZ ficticio de Bassa"
        Me.CheckBox12.UseVisualStyleBackColor = True
        '
        'optPmin
        '
        Me.optPmin.AutoSize = True
        Me.optPmin.Location = New System.Drawing.Point(164, 150)
        Me.optPmin.Name = "optPmin"
        Me.optPmin.Size = New System.Drawing.Size(43, 16)
        Me.optPmin.TabIndex = 23
        Me.optPmin.Text = "PMin"
        Me.optPmin.UseVisualStyleBackColor = True
        '
        'txtdZBassa
        '
        Me.txtdZBassa.Location = New System.Drawing.Point(228, 126)
        Me.txtdZBassa.Name = "txtdZBassa"
        Me.txtdZBassa.Size = New System.Drawing.Size(34, 18)
        Me.txtdZBassa.TabIndex = 15
        '
        'optPdin
        '
        Me.optPdin.AutoSize = True
        Me.optPdin.Location = New System.Drawing.Point(217, 150)
        Me.optPdin.Name = "optPdin"
        Me.optPdin.Size = New System.Drawing.Size(68, 16)
        Me.optPdin.TabIndex = 24
        Me.optPdin.Text = "PDinamica"
        Me.optPdin.UseVisualStyleBackColor = True
        '
        'optSetPminAuto
        '
        Me.optSetPminAuto.AutoSize = True
        Me.optSetPminAuto.Checked = True
        Me.optSetPminAuto.Location = New System.Drawing.Point(212, 106)
        Me.optSetPminAuto.Name = "optSetPminAuto"
        Me.optSetPminAuto.Size = New System.Drawing.Size(62, 16)
        Me.optSetPminAuto.TabIndex = 26
        Me.optSetPminAuto.TabStop = True
        Me.optSetPminAuto.Text = "PMinAuto"
        Me.optSetPminAuto.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(202, 129)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(16, 12)
        Me.Label1.TabIndex = 16
        Me.Label1.Text = "dZ"
        '
        'optSetPmin
        '
        Me.optSetPmin.AutoSize = True
        Me.optSetPmin.Location = New System.Drawing.Point(154, 106)
        Me.optSetPmin.Name = "optSetPmin"
        Me.optSetPmin.Size = New System.Drawing.Size(43, 16)
        Me.optSetPmin.TabIndex = 25
        Me.optSetPmin.Text = "PMin"
        Me.optSetPmin.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        Me.CheckBox11.AutoSize = True
        Me.CheckBox11.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox11.Location = New System.Drawing.Point(6, 107)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(142, 16)
        Me.CheckBox11.TabIndex = 12
        Me.CheckBox11.Text = "Asignar PminAuto al campo:"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(757, 375)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Patrones de Riego"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(6, 6)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Button1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.DGridDotaciones)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.chkVerTodas)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdGraphic)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdEditar)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdCancel)
        Me.SplitContainer1.Panel2.Controls.Add(Me.lstIDRegs)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel2.Controls.Add(Me.cmdGuardar)
        Me.SplitContainer1.Panel2.Controls.Add(Me.DGridPatrones)
        Me.SplitContainer1.Size = New System.Drawing.Size(738, 366)
        Me.SplitContainer1.SplitterDistance = 184
        Me.SplitContainer1.TabIndex = 20
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Enabled = False
        Me.Button1.Location = New System.Drawing.Point(635, 154)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(100, 23)
        Me.Button1.TabIndex = 19
        Me.Button1.Text = "Guarda Dotaciones"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'DGridDotaciones
        '
        Me.DGridDotaciones.AllowUserToResizeRows = False
        DataGridViewCellStyle33.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGridDotaciones.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle33
        Me.DGridDotaciones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle34.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle34.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle34.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle34.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle34.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle34.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle34.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridDotaciones.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle34
        Me.DGridDotaciones.ColumnHeadersHeight = 40
        Me.DGridDotaciones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle35.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle35.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle35.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle35.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle35.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle35.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle35.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGridDotaciones.DefaultCellStyle = DataGridViewCellStyle35
        Me.DGridDotaciones.Location = New System.Drawing.Point(6, 18)
        Me.DGridDotaciones.MultiSelect = False
        Me.DGridDotaciones.Name = "DGridDotaciones"
        Me.DGridDotaciones.RowHeadersWidth = 30
        Me.DGridDotaciones.Size = New System.Drawing.Size(729, 130)
        Me.DGridDotaciones.TabIndex = 16
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(8, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 12)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Dotaciones"
        '
        'chkVerTodas
        '
        Me.chkVerTodas.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkVerTodas.AutoSize = True
        Me.chkVerTodas.Location = New System.Drawing.Point(6, 151)
        Me.chkVerTodas.Name = "chkVerTodas"
        Me.chkVerTodas.Size = New System.Drawing.Size(65, 16)
        Me.chkVerTodas.TabIndex = 24
        Me.chkVerTodas.Text = "Ver Todas"
        Me.chkVerTodas.UseVisualStyleBackColor = True
        '
        'cmdGraphic
        '
        Me.cmdGraphic.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdGraphic.Location = New System.Drawing.Point(127, 150)
        Me.cmdGraphic.Name = "cmdGraphic"
        Me.cmdGraphic.Size = New System.Drawing.Size(77, 23)
        Me.cmdGraphic.TabIndex = 23
        Me.cmdGraphic.Text = "Grafico"
        Me.cmdGraphic.UseVisualStyleBackColor = True
        '
        'cmdEditar
        '
        Me.cmdEditar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdEditar.Location = New System.Drawing.Point(660, 150)
        Me.cmdEditar.Name = "cmdEditar"
        Me.cmdEditar.Size = New System.Drawing.Size(75, 23)
        Me.cmdEditar.TabIndex = 22
        Me.cmdEditar.Text = "Editar"
        Me.cmdEditar.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Enabled = False
        Me.cmdCancel.Location = New System.Drawing.Point(207, 150)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(75, 23)
        Me.cmdCancel.TabIndex = 21
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'lstIDRegs
        '
        Me.lstIDRegs.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstIDRegs.FormattingEnabled = True
        Me.lstIDRegs.ItemHeight = 12
        Me.lstIDRegs.Location = New System.Drawing.Point(6, 18)
        Me.lstIDRegs.Name = "lstIDRegs"
        Me.lstIDRegs.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstIDRegs.Size = New System.Drawing.Size(113, 124)
        Me.lstIDRegs.TabIndex = 20
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(8, 3)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 12)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Patrones de Reg"
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdGuardar.Enabled = False
        Me.cmdGuardar.Location = New System.Drawing.Point(288, 150)
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(75, 23)
        Me.cmdGuardar.TabIndex = 15
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.UseVisualStyleBackColor = True
        '
        'DGridPatrones
        '
        Me.DGridPatrones.AllowUserToAddRows = False
        Me.DGridPatrones.AllowUserToDeleteRows = False
        Me.DGridPatrones.AllowUserToResizeRows = False
        DataGridViewCellStyle36.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGridPatrones.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle36
        Me.DGridPatrones.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGridPatrones.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle37.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle37.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle37.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle37.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle37.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle37.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle37.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridPatrones.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle37
        Me.DGridPatrones.ColumnHeadersHeight = 40
        Me.DGridPatrones.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGridPatrones.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OBJECTID, Me.ID_REG, Me.ID_Dot, Me.Mes, Me.CFC, Me.HRiego, Me.DRiego, Me.DotMenor, Me.ClassArea, Me.DotMayor, Me.PEmisor, Me.HEmisor, Me.PerdFiltroCP, Me.PerdVHV, Me.PerdFiltro, Me.ErrTopo, Me.PercPerdPar, Me.IncArea, Me.QCoberturaTotal, Me.HReserva, Me.ExplotSupMin, Me.ExplotSupMax})
        DataGridViewCellStyle38.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle38.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle38.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle38.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle38.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle38.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle38.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGridPatrones.DefaultCellStyle = DataGridViewCellStyle38
        Me.DGridPatrones.Location = New System.Drawing.Point(125, 18)
        Me.DGridPatrones.MultiSelect = False
        Me.DGridPatrones.Name = "DGridPatrones"
        Me.DGridPatrones.ReadOnly = True
        Me.DGridPatrones.RowHeadersWidth = 30
        Me.DGridPatrones.Size = New System.Drawing.Size(610, 126)
        Me.DGridPatrones.TabIndex = 17
        '
        'OBJECTID
        '
        Me.OBJECTID.HeaderText = "OBJECTID"
        Me.OBJECTID.Name = "OBJECTID"
        Me.OBJECTID.ReadOnly = True
        Me.OBJECTID.Visible = False
        Me.OBJECTID.Width = 76
        '
        'ID_REG
        '
        Me.ID_REG.HeaderText = "ID Patron de Riego"
        Me.ID_REG.Name = "ID_REG"
        Me.ID_REG.ReadOnly = True
        Me.ID_REG.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ID_REG.Width = 79
        '
        'ID_Dot
        '
        Me.ID_Dot.HeaderText = "Dotación"
        Me.ID_Dot.Name = "ID_Dot"
        Me.ID_Dot.ReadOnly = True
        Me.ID_Dot.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ID_Dot.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ID_Dot.Width = 67
        '
        'Mes
        '
        Me.Mes.HeaderText = "Mes"
        Me.Mes.Name = "Mes"
        Me.Mes.ReadOnly = True
        Me.Mes.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Mes.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Mes.Width = 47
        '
        'CFC
        '
        Me.CFC.HeaderText = "CFC (l/s/ha)"
        Me.CFC.Name = "CFC"
        Me.CFC.ReadOnly = True
        Me.CFC.Width = 76
        '
        'HRiego
        '
        Me.HRiego.HeaderText = "Horas Riego/Dia"
        Me.HRiego.Name = "HRiego"
        Me.HRiego.ReadOnly = True
        Me.HRiego.Width = 91
        '
        'DRiego
        '
        Me.DRiego.HeaderText = "Dias de Riego"
        Me.DRiego.Name = "DRiego"
        Me.DRiego.ReadOnly = True
        Me.DRiego.Width = 82
        '
        'DotMenor
        '
        Me.DotMenor.HeaderText = "Caudal Parcelas Menores (l/s)"
        Me.DotMenor.Name = "DotMenor"
        Me.DotMenor.ReadOnly = True
        Me.DotMenor.Width = 127
        '
        'ClassArea
        '
        Me.ClassArea.HeaderText = "Area de Corte (m2)"
        Me.ClassArea.Name = "ClassArea"
        Me.ClassArea.ReadOnly = True
        Me.ClassArea.Width = 84
        '
        'DotMayor
        '
        Me.DotMayor.HeaderText = "Dot. Parcelas Mayores (l/s/ha)"
        Me.DotMayor.Name = "DotMayor"
        Me.DotMayor.ReadOnly = True
        Me.DotMayor.Width = 118
        '
        'PEmisor
        '
        Me.PEmisor.HeaderText = "Pres. Emisor (m)"
        Me.PEmisor.Name = "PEmisor"
        Me.PEmisor.ReadOnly = True
        Me.PEmisor.Width = 80
        '
        'HEmisor
        '
        Me.HEmisor.HeaderText = "Altura Emisor (m)"
        Me.HEmisor.Name = "HEmisor"
        Me.HEmisor.ReadOnly = True
        Me.HEmisor.Width = 82
        '
        'PerdFiltroCP
        '
        Me.PerdFiltroCP.HeaderText = "dH Filtro CP (m)"
        Me.PerdFiltroCP.Name = "PerdFiltroCP"
        Me.PerdFiltroCP.ReadOnly = True
        Me.PerdFiltroCP.Width = 79
        '
        'PerdVHV
        '
        Me.PerdVHV.HeaderText = "dH Valvula HV (m)"
        Me.PerdVHV.Name = "PerdVHV"
        Me.PerdVHV.ReadOnly = True
        Me.PerdVHV.Width = 87
        '
        'PerdFiltro
        '
        Me.PerdFiltro.HeaderText = "dH Filtro (m)"
        Me.PerdFiltro.Name = "PerdFiltro"
        Me.PerdFiltro.ReadOnly = True
        Me.PerdFiltro.Width = 77
        '
        'ErrTopo
        '
        Me.ErrTopo.HeaderText = "Error Topografico (m)"
        Me.ErrTopo.Name = "ErrTopo"
        Me.ErrTopo.ReadOnly = True
        Me.ErrTopo.Width = 96
        '
        'PercPerdPar
        '
        Me.PercPerdPar.HeaderText = "J Interna (m/m)"
        Me.PercPerdPar.Name = "PercPerdPar"
        Me.PercPerdPar.ReadOnly = True
        Me.PercPerdPar.Width = 88
        '
        'IncArea
        '
        Me.IncArea.HeaderText = "Mayoración Area (%)"
        Me.IncArea.Name = "IncArea"
        Me.IncArea.ReadOnly = True
        Me.IncArea.Width = 95
        '
        'QCoberturaTotal
        '
        Me.QCoberturaTotal.HeaderText = "Pluviom. Sistema de Riego (l/s/ha)"
        Me.QCoberturaTotal.Name = "QCoberturaTotal"
        Me.QCoberturaTotal.ReadOnly = True
        Me.QCoberturaTotal.Width = 110
        '
        'HReserva
        '
        Me.HReserva.HeaderText = "dH Reserva (m)"
        Me.HReserva.Name = "HReserva"
        Me.HReserva.ReadOnly = True
        Me.HReserva.Width = 90
        '
        'ExplotSupMin
        '
        Me.ExplotSupMin.HeaderText = "Sup Explot Min (m2)"
        Me.ExplotSupMin.Name = "ExplotSupMin"
        Me.ExplotSupMin.ReadOnly = True
        Me.ExplotSupMin.Width = 88
        '
        'ExplotSupMax
        '
        Me.ExplotSupMax.HeaderText = "Sup Explot Max (m2)"
        Me.ExplotSupMax.Name = "ExplotSupMax"
        Me.ExplotSupMax.ReadOnly = True
        Me.ExplotSupMax.Width = 90
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.lblAlertaHidrantes)
        Me.TabPage3.Controls.Add(Me.Label13)
        Me.TabPage3.Controls.Add(Me.txtTotal)
        Me.TabPage3.Controls.Add(Me.Label12)
        Me.TabPage3.Controls.Add(Me.txtCostHidrants)
        Me.TabPage3.Controls.Add(Me.Button9)
        Me.TabPage3.Controls.Add(Me.DGridResumPatron)
        Me.TabPage3.Controls.Add(Me.cmdSaveSimul)
        Me.TabPage3.Controls.Add(Me.DGridSimulaciones)
        Me.TabPage3.Controls.Add(Me.Button11)
        Me.TabPage3.Controls.Add(Me.Button10)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.Label6)
        Me.TabPage3.Controls.Add(Me.txtCostTotal)
        Me.TabPage3.Controls.Add(Me.txtCost2)
        Me.TabPage3.Controls.Add(Me.txtCost3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(757, 375)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Resultados"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'lblAlertaHidrantes
        '
        Me.lblAlertaHidrantes.AutoSize = True
        Me.lblAlertaHidrantes.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblAlertaHidrantes.ForeColor = System.Drawing.Color.Red
        Me.lblAlertaHidrantes.Location = New System.Drawing.Point(341, 52)
        Me.lblAlertaHidrantes.Name = "lblAlertaHidrantes"
        Me.lblAlertaHidrantes.Size = New System.Drawing.Size(195, 14)
        Me.lblAlertaHidrantes.TabIndex = 17
        Me.lblAlertaHidrantes.Text = "XXX Hidrantes sin precio conocido"
        Me.lblAlertaHidrantes.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(606, 52)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(33, 14)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "Total"
        '
        'txtTotal
        '
        Me.txtTotal.BackColor = System.Drawing.SystemColors.Info
        Me.txtTotal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTotal.Location = New System.Drawing.Point(650, 49)
        Me.txtTotal.Name = "txtTotal"
        Me.txtTotal.ReadOnly = True
        Me.txtTotal.Size = New System.Drawing.Size(100, 20)
        Me.txtTotal.TabIndex = 15
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(7, 52)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(84, 14)
        Me.Label12.TabIndex = 14
        Me.Label12.Text = "Coste Hidrantes"
        '
        'txtCostHidrants
        '
        Me.txtCostHidrants.BackColor = System.Drawing.SystemColors.Info
        Me.txtCostHidrants.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostHidrants.Location = New System.Drawing.Point(111, 48)
        Me.txtCostHidrants.Name = "txtCostHidrants"
        Me.txtCostHidrants.ReadOnly = True
        Me.txtCostHidrants.Size = New System.Drawing.Size(85, 20)
        Me.txtCostHidrants.TabIndex = 13
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(6, 29)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(93, 23)
        Me.Button9.TabIndex = 12
        Me.Button9.Text = "Valorar Hidrantes"
        Me.Button9.UseVisualStyleBackColor = True
        Me.Button9.Visible = False
        '
        'DGridResumPatron
        '
        Me.DGridResumPatron.AllowUserToAddRows = False
        Me.DGridResumPatron.AllowUserToDeleteRows = False
        Me.DGridResumPatron.AllowUserToResizeColumns = False
        Me.DGridResumPatron.AllowUserToResizeRows = False
        Me.DGridResumPatron.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGridResumPatron.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle39.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle39.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle39.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle39.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle39.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle39.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle39.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridResumPatron.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle39
        Me.DGridResumPatron.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column8, Me.Column9, Me.Column10, Me.Column11, Me.Column12, Me.Column7, Me.Column13, Me.Column14, Me.Column15})
        Me.DGridResumPatron.Location = New System.Drawing.Point(6, 224)
        Me.DGridResumPatron.MultiSelect = False
        Me.DGridResumPatron.Name = "DGridResumPatron"
        Me.DGridResumPatron.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGridResumPatron.RowHeadersVisible = False
        Me.DGridResumPatron.RowHeadersWidth = 5
        DataGridViewCellStyle40.BackColor = System.Drawing.SystemColors.Info
        Me.DGridResumPatron.RowsDefaultCellStyle = DataGridViewCellStyle40
        Me.DGridResumPatron.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGridResumPatron.Size = New System.Drawing.Size(744, 96)
        Me.DGridResumPatron.TabIndex = 11
        '
        'Column8
        '
        Me.Column8.HeaderText = "ID_Simul"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.Visible = False
        '
        'Column9
        '
        Me.Column9.HeaderText = "ID_REG"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.Width = 50
        '
        'Column10
        '
        Me.Column10.HeaderText = "Mes"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.Width = 80
        '
        'Column11
        '
        Me.Column11.HeaderText = "HPatron"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.Width = 50
        '
        'Column12
        '
        Me.Column12.HeaderText = "QMin"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.Width = 50
        '
        'Column7
        '
        Me.Column7.HeaderText = "Sup. Corte"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.Width = 85
        '
        'Column13
        '
        Me.Column13.HeaderText = "Q (l/s/ha)"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.Width = 55
        '
        'Column14
        '
        Me.Column14.HeaderText = "Sup. Min"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.Width = 75
        '
        'Column15
        '
        Me.Column15.HeaderText = "Sup. Max"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.Width = 75
        '
        'cmdSaveSimul
        '
        Me.cmdSaveSimul.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSaveSimul.Location = New System.Drawing.Point(631, 346)
        Me.cmdSaveSimul.Name = "cmdSaveSimul"
        Me.cmdSaveSimul.Size = New System.Drawing.Size(119, 23)
        Me.cmdSaveSimul.TabIndex = 10
        Me.cmdSaveSimul.Text = "Guardar Dimensionado"
        Me.cmdSaveSimul.UseVisualStyleBackColor = True
        '
        'DGridSimulaciones
        '
        Me.DGridSimulaciones.AllowUserToAddRows = False
        Me.DGridSimulaciones.AllowUserToDeleteRows = False
        Me.DGridSimulaciones.AllowUserToResizeColumns = False
        Me.DGridSimulaciones.AllowUserToResizeRows = False
        Me.DGridSimulaciones.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        Me.DGridSimulaciones.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle41.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle41.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle41.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle41.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle41.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle41.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGridSimulaciones.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle41
        Me.DGridSimulaciones.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column1, Me.Column6, Me.Column2, Me.Hbassa, Me.Q, Me.Column3, Me.Column4, Me.Column5, Me.Column16, Me.Column17})
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle42.BackColor = System.Drawing.SystemColors.Info
        DataGridViewCellStyle42.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle42.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle42.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle42.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle42.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGridSimulaciones.DefaultCellStyle = DataGridViewCellStyle42
        Me.DGridSimulaciones.Location = New System.Drawing.Point(6, 89)
        Me.DGridSimulaciones.MultiSelect = False
        Me.DGridSimulaciones.Name = "DGridSimulaciones"
        Me.DGridSimulaciones.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGridSimulaciones.RowHeadersVisible = False
        Me.DGridSimulaciones.RowHeadersWidth = 10
        DataGridViewCellStyle43.BackColor = System.Drawing.SystemColors.Info
        DataGridViewCellStyle43.ForeColor = System.Drawing.SystemColors.InfoText
        Me.DGridSimulaciones.RowsDefaultCellStyle = DataGridViewCellStyle43
        Me.DGridSimulaciones.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGridSimulaciones.Size = New System.Drawing.Size(745, 129)
        Me.DGridSimulaciones.TabIndex = 9
        '
        'Column1
        '
        Me.Column1.HeaderText = "ID_Simul"
        Me.Column1.Name = "Column1"
        Me.Column1.Visible = False
        Me.Column1.Width = 80
        '
        'Column6
        '
        Me.Column6.HeaderText = "Red"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.Width = 65
        '
        'Column2
        '
        Me.Column2.HeaderText = "Descripción"
        Me.Column2.Name = "Column2"
        Me.Column2.Width = 150
        '
        'Hbassa
        '
        Me.Hbassa.HeaderText = "H Balsa (m)"
        Me.Hbassa.Name = "Hbassa"
        Me.Hbassa.Width = 80
        '
        'Q
        '
        Me.Q.HeaderText = "Q (l/s)"
        Me.Q.Name = "Q"
        Me.Q.Width = 55
        '
        'Column3
        '
        Me.Column3.HeaderText = "Coste Sec."
        Me.Column3.Name = "Column3"
        Me.Column3.Width = 80
        '
        'Column4
        '
        Me.Column4.HeaderText = "Coste Terc."
        Me.Column4.Name = "Column4"
        Me.Column4.Width = 80
        '
        'Column5
        '
        Me.Column5.HeaderText = "Coste Total"
        Me.Column5.Name = "Column5"
        Me.Column5.Width = 80
        '
        'Column16
        '
        Me.Column16.HeaderText = "PDisp-PMin"
        Me.Column16.Name = "Column16"
        Me.Column16.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column16.Width = 60
        '
        'Column17
        '
        Me.Column17.HeaderText = "PDisp-PDin"
        Me.Column17.Name = "Column17"
        Me.Column17.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Column17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Column17.Width = 60
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(6, 341)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(75, 23)
        Me.Button11.TabIndex = 8
        Me.Button11.Text = "Normal"
        Me.Button11.UseVisualStyleBackColor = True
        Me.Button11.Visible = False
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(87, 341)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(75, 23)
        Me.Button10.TabIndex = 7
        Me.Button10.Text = "Button10"
        Me.Button10.UseVisualStyleBackColor = True
        Me.Button10.Visible = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(524, 14)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(115, 14)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Total Conducciones"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(6, 12)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(99, 14)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Coste Secundarias"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(202, 12)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(85, 14)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Coste Terciarias"
        '
        'txtCostTotal
        '
        Me.txtCostTotal.BackColor = System.Drawing.SystemColors.Info
        Me.txtCostTotal.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCostTotal.Location = New System.Drawing.Point(650, 11)
        Me.txtCostTotal.Name = "txtCostTotal"
        Me.txtCostTotal.ReadOnly = True
        Me.txtCostTotal.Size = New System.Drawing.Size(100, 20)
        Me.txtCostTotal.TabIndex = 2
        '
        'txtCost2
        '
        Me.txtCost2.BackColor = System.Drawing.SystemColors.Info
        Me.txtCost2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCost2.Location = New System.Drawing.Point(111, 9)
        Me.txtCost2.Name = "txtCost2"
        Me.txtCost2.ReadOnly = True
        Me.txtCost2.Size = New System.Drawing.Size(85, 20)
        Me.txtCost2.TabIndex = 1
        '
        'txtCost3
        '
        Me.txtCost3.BackColor = System.Drawing.SystemColors.Info
        Me.txtCost3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCost3.Location = New System.Drawing.Point(294, 9)
        Me.txtCost3.Name = "txtCost3"
        Me.txtCost3.ReadOnly = True
        Me.txtCost3.Size = New System.Drawing.Size(85, 20)
        Me.txtCost3.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label11)
        Me.TabPage4.Controls.Add(Me.Label10)
        Me.TabPage4.Controls.Add(Me.txtHi)
        Me.TabPage4.Controls.Add(Me.txtHf)
        Me.TabPage4.Controls.Add(Me.txtDPunta)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Controls.Add(Me.MSChartCrops)
        Me.TabPage4.Controls.Add(Me.lstCrops)
        Me.TabPage4.Controls.Add(Me.Button13)
        Me.TabPage4.Controls.Add(Me.cmdExportHydrogen)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(757, 375)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "HydroGen"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(274, 343)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(70, 12)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "Horas de Riego"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(160, 343)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(64, 12)
        Me.Label10.TabIndex = 67
        Me.Label10.Text = "Nº Dias Punta"
        '
        'txtHi
        '
        Me.txtHi.Location = New System.Drawing.Point(350, 340)
        Me.txtHi.Name = "txtHi"
        Me.txtHi.Size = New System.Drawing.Size(36, 18)
        Me.txtHi.TabIndex = 65
        Me.txtHi.Text = "1"
        '
        'txtHf
        '
        Me.txtHf.Location = New System.Drawing.Point(392, 340)
        Me.txtHf.Name = "txtHf"
        Me.txtHf.Size = New System.Drawing.Size(36, 18)
        Me.txtHf.TabIndex = 66
        Me.txtHf.Text = "24"
        '
        'txtDPunta
        '
        Me.txtDPunta.Location = New System.Drawing.Point(230, 340)
        Me.txtDPunta.Name = "txtDPunta"
        Me.txtDPunta.Size = New System.Drawing.Size(26, 18)
        Me.txtDPunta.TabIndex = 64
        Me.txtDPunta.Text = "10"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtPercent)
        Me.GroupBox3.Controls.Add(Me.chkCropAsignOpt)
        Me.GroupBox3.Controls.Add(Me.cmdAssignCrops)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 272)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(141, 92)
        Me.GroupBox3.TabIndex = 63
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Alocación aleatoria cultivos"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(53, 42)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(79, 12)
        Me.Label9.TabIndex = 62
        Me.Label9.Text = "% de las parcelas"
        '
        'txtPercent
        '
        Me.txtPercent.Location = New System.Drawing.Point(6, 39)
        Me.txtPercent.Name = "txtPercent"
        Me.txtPercent.Size = New System.Drawing.Size(37, 18)
        Me.txtPercent.TabIndex = 61
        Me.txtPercent.Text = "100"
        '
        'chkCropAsignOpt
        '
        Me.chkCropAsignOpt.AutoSize = True
        Me.chkCropAsignOpt.Location = New System.Drawing.Point(6, 17)
        Me.chkCropAsignOpt.Name = "chkCropAsignOpt"
        Me.chkCropAsignOpt.Size = New System.Drawing.Size(141, 17)
        Me.chkCropAsignOpt.TabIndex = 60
        Me.chkCropAsignOpt.Text = "Solo Parcelas sin cultivo"
        Me.chkCropAsignOpt.UseVisualStyleBackColor = True
        '
        'cmdAssignCrops
        '
        Me.cmdAssignCrops.Location = New System.Drawing.Point(6, 63)
        Me.cmdAssignCrops.Name = "cmdAssignCrops"
        Me.cmdAssignCrops.Size = New System.Drawing.Size(126, 23)
        Me.cmdAssignCrops.TabIndex = 59
        Me.cmdAssignCrops.Text = "Distribuir Cultivos"
        Me.cmdAssignCrops.UseVisualStyleBackColor = True
        '
        'MSChartCrops
        '
        Me.MSChartCrops.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MSChartCrops.BackColor = System.Drawing.SystemColors.Control
        ChartArea4.AxisX.IsLabelAutoFit = False
        ChartArea4.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea4.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea4.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea4.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea4.AxisX2.IsLabelAutoFit = False
        ChartArea4.AxisX2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea4.AxisX2.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea4.AxisY.IsLabelAutoFit = False
        ChartArea4.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea4.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea4.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea4.AxisY.MinorGrid.Enabled = True
        ChartArea4.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea4.AxisY.Title = "Superficie (Ha)"
        ChartArea4.AxisY2.IsLabelAutoFit = False
        ChartArea4.AxisY2.LabelAutoFitMaxFontSize = 8
        ChartArea4.AxisY2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea4.AxisY2.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea4.AxisY2.Title = "Fallos"
        ChartArea4.Name = "ChartAreaGeneral"
        Me.MSChartCrops.ChartAreas.Add(ChartArea4)
        Me.MSChartCrops.Cursor = System.Windows.Forms.Cursors.Cross
        Me.MSChartCrops.Location = New System.Drawing.Point(150, 10)
        Me.MSChartCrops.Name = "MSChartCrops"
        Me.MSChartCrops.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Series6.ChartArea = "ChartAreaGeneral"
        Series6.Name = "Series6"
        Series6.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[String]
        Series6.YValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.[Double]
        Me.MSChartCrops.Series.Add(Series6)
        Me.MSChartCrops.Size = New System.Drawing.Size(600, 323)
        Me.MSChartCrops.TabIndex = 58
        Me.MSChartCrops.Text = "Chart1"
        '
        'lstCrops
        '
        Me.lstCrops.CheckOnClick = True
        Me.lstCrops.FormattingEnabled = True
        Me.lstCrops.Location = New System.Drawing.Point(3, 10)
        Me.lstCrops.Name = "lstCrops"
        Me.lstCrops.Size = New System.Drawing.Size(141, 212)
        Me.lstCrops.TabIndex = 57
        '
        'Button13
        '
        Me.Button13.Location = New System.Drawing.Point(3, 227)
        Me.Button13.Name = "Button13"
        Me.Button13.Size = New System.Drawing.Size(141, 25)
        Me.Button13.TabIndex = 56
        Me.Button13.Text = "Importar Cultivos Hydrogen"
        Me.Button13.UseVisualStyleBackColor = True
        '
        'cmdExportHydrogen
        '
        Me.cmdExportHydrogen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportHydrogen.Enabled = False
        Me.cmdExportHydrogen.Location = New System.Drawing.Point(612, 342)
        Me.cmdExportHydrogen.Name = "cmdExportHydrogen"
        Me.cmdExportHydrogen.Size = New System.Drawing.Size(138, 25)
        Me.cmdExportHydrogen.TabIndex = 55
        Me.cmdExportHydrogen.Text = "Crear Proyecto Hydrogen"
        Me.cmdExportHydrogen.UseVisualStyleBackColor = True
        '
        'DDridPatronSimul
        '
        Me.DDridPatronSimul.AllowUserToAddRows = False
        Me.DDridPatronSimul.AllowUserToDeleteRows = False
        Me.DDridPatronSimul.AllowUserToResizeRows = False
        DataGridViewCellStyle44.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DDridPatronSimul.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle44
        Me.DDridPatronSimul.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle45.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle45.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle45.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle45.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle45.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle45.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle45.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DDridPatronSimul.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle45
        Me.DDridPatronSimul.ColumnHeadersHeight = 40
        Me.DDridPatronSimul.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        DataGridViewCellStyle46.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle46.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle46.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle46.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle46.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle46.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle46.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DDridPatronSimul.DefaultCellStyle = DataGridViewCellStyle46
        Me.DDridPatronSimul.Location = New System.Drawing.Point(6, 17)
        Me.DDridPatronSimul.MultiSelect = False
        Me.DDridPatronSimul.Name = "DDridPatronSimul"
        Me.DDridPatronSimul.ReadOnly = True
        Me.DDridPatronSimul.RowHeadersWidth = 30
        Me.DDridPatronSimul.Size = New System.Drawing.Size(125, 100)
        Me.DDridPatronSimul.TabIndex = 18
        '
        'frmPanelControl
        '
        Me.AcceptButton = Me.cmdExport
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(971, 410)
        Me.Controls.Add(Me.SplitContainer2)
        Me.Font = New System.Drawing.Font("Arial", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmPanelControl"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DGridDotaciones, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGridPatrones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.DGridResumPatron, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGridSimulaciones, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.MSChartCrops, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DDridPatronSimul, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmdExport As System.Windows.Forms.Button
    Friend WithEvents cmdIMPORTAR As System.Windows.Forms.Button
    Friend WithEvents chkFiltra3 As System.Windows.Forms.CheckBox
    Friend WithEvents cmdExportEPANET As System.Windows.Forms.Button
    Friend WithEvents cmdEPANET As System.Windows.Forms.Button
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ChkFiltraPar As System.Windows.Forms.CheckBox
    Friend WithEvents chkVerDesconectadas As System.Windows.Forms.CheckBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents Button23 As System.Windows.Forms.Button
    Friend WithEvents Button22 As System.Windows.Forms.Button
    Friend WithEvents Button16 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button21 As System.Windows.Forms.Button
    Friend WithEvents txtUSLength As System.Windows.Forms.TextBox
    Friend WithEvents txtNode As System.Windows.Forms.TextBox
    Friend WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents Button18 As System.Windows.Forms.Button
    Friend WithEvents Button19 As System.Windows.Forms.Button
    Friend WithEvents Button17 As System.Windows.Forms.Button
    Friend WithEvents Button15 As System.Windows.Forms.Button
    Friend WithEvents Button14 As System.Windows.Forms.Button
    Friend WithEvents Button12 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents CheckBox5 As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdCalcular As System.Windows.Forms.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents DGridDotaciones As System.Windows.Forms.DataGridView
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents chkVerTodas As System.Windows.Forms.CheckBox
    Friend WithEvents cmdGraphic As System.Windows.Forms.Button
    Friend WithEvents cmdEditar As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents lstIDRegs As System.Windows.Forms.ListBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdGuardar As System.Windows.Forms.Button
    Friend WithEvents DGridPatrones As System.Windows.Forms.DataGridView
    Friend WithEvents OBJECTID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_REG As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID_Dot As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Mes As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents CFC As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HRiego As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DRiego As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DotMenor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ClassArea As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DotMayor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PEmisor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HEmisor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PerdFiltroCP As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PerdVHV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PerdFiltro As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ErrTopo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PercPerdPar As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents IncArea As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QCoberturaTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents HReserva As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExplotSupMin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ExplotSupMax As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents lblAlertaHidrantes As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtCostHidrants As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents DGridResumPatron As System.Windows.Forms.DataGridView
    Friend WithEvents Column8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column9 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column10 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column11 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column15 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdSaveSimul As System.Windows.Forms.Button
    Friend WithEvents DGridSimulaciones As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Hbassa As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Q As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column16 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Column17 As System.Windows.Forms.DataGridViewButtonColumn
    Friend WithEvents Button11 As System.Windows.Forms.Button
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtCostTotal As System.Windows.Forms.TextBox
    Friend WithEvents txtCost2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCost3 As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtHi As System.Windows.Forms.TextBox
    Friend WithEvents txtHf As System.Windows.Forms.TextBox
    Friend WithEvents txtDPunta As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtPercent As System.Windows.Forms.TextBox
    Friend WithEvents chkCropAsignOpt As System.Windows.Forms.CheckBox
    Friend WithEvents cmdAssignCrops As System.Windows.Forms.Button
    Friend WithEvents MSChartCrops As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents lstCrops As System.Windows.Forms.CheckedListBox
    Friend WithEvents Button13 As System.Windows.Forms.Button
    Friend WithEvents cmdExportHydrogen As System.Windows.Forms.Button
    Friend WithEvents DDridPatronSimul As System.Windows.Forms.DataGridView
End Class
