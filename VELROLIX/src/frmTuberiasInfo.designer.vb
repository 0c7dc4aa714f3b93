<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTuberiasInfo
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cbxMaterial = New System.Windows.Forms.ComboBox()
        Me.txtPDinFin = New System.Windows.Forms.TextBox()
        Me.txtPest = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtQ = New System.Windows.Forms.TextBox()
        Me.txtV = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtSUP = New System.Windows.Forms.TextBox()
        Me.txtQSup = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtJ = New System.Windows.Forms.TextBox()
        Me.txtJL = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtLEQ = New System.Windows.Forms.TextBox()
        Me.txtL = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtDHTotal = New System.Windows.Forms.TextBox()
        Me.labeldhtital = New System.Windows.Forms.Label()
        Me.txtTIPUS = New System.Windows.Forms.TextBox()
        Me.txtNINI = New System.Windows.Forms.TextBox()
        Me.txtNFin = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtPDinIni = New System.Windows.Forms.TextBox()
        Me.txtPestIni = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtZini = New System.Windows.Forms.TextBox()
        Me.txtZFin = New System.Windows.Forms.TextBox()
        Me.txtDHs = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBoxPZ = New System.Windows.Forms.GroupBox()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.txtPEstMax = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkFijaTuberia = New System.Windows.Forms.CheckBox()
        Me.lblLab = New System.Windows.Forms.Label()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.cbxArcos = New System.Windows.Forms.ComboBox()
        Me.chkForceQ = New System.Windows.Forms.CheckBox()
        Me.txtVMax = New System.Windows.Forms.TextBox()
        Me.lblTurno = New System.Windows.Forms.Label()
        Me.txtQUser = New System.Windows.Forms.TextBox()
        Me.txtVmin = New System.Windows.Forms.TextBox()
        Me.lblVmin = New System.Windows.Forms.Label()
        Me.GroupBoxQ = New System.Windows.Forms.GroupBox()
        Me.txtQm3h_PR = New System.Windows.Forms.TextBox()
        Me.txtQls_PR = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtQSup_PR = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtQm3h = New System.Windows.Forms.TextBox()
        Me.GroupBoxDH = New System.Windows.Forms.GroupBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.lblDNCandidatos = New System.Windows.Forms.Label()
        Me.DataGridView3 = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Month = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NTomas = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QMed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Qac = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QClem = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Sup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Qesp = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.DataGridView2 = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.cbxEN_Status = New System.Windows.Forms.ComboBox()
        Me.cmdUpdatePressure = New System.Windows.Forms.Button()
        Me.txtIter = New System.Windows.Forms.TextBox()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.GroupBoxP_EN = New System.Windows.Forms.GroupBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtPdinFin_EN = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtPDinIni_EN = New System.Windows.Forms.TextBox()
        Me.GroupBoxQ_EN = New System.Windows.Forms.GroupBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtQm3h_EN = New System.Windows.Forms.TextBox()
        Me.txtQ_EN = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtV_EN = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtQsup_EN = New System.Windows.Forms.TextBox()
        Me.GroupBoxDH_EN = New System.Windows.Forms.GroupBox()
        Me.txtJL_EN = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtJ_EN = New System.Windows.Forms.TextBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtDHs_EN = New System.Windows.Forms.TextBox()
        Me.txtDHTotal_EN = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.lnkRecuperarseleccion = New System.Windows.Forms.LinkLabel()
        Me.chkCenterMap = New System.Windows.Forms.CheckBox()
        Me.txtSP_User = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.GroupBoxPZ.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBoxQ.SuspendLayout()
        Me.GroupBoxDH.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBoxP_EN.SuspendLayout()
        Me.GroupBoxQ_EN.SuspendLayout()
        Me.GroupBoxDH_EN.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdOK
        '
        Me.cmdOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOK.Location = New System.Drawing.Point(708, 486)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(105, 26)
        Me.cmdOK.TabIndex = 0
        Me.cmdOK.Text = "Guardar"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cbxMaterial
        '
        Me.cbxMaterial.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxMaterial.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxMaterial.FormattingEnabled = True
        Me.cbxMaterial.Location = New System.Drawing.Point(588, 46)
        Me.cbxMaterial.Name = "cbxMaterial"
        Me.cbxMaterial.Size = New System.Drawing.Size(191, 22)
        Me.cbxMaterial.TabIndex = 2
        '
        'txtPDinFin
        '
        Me.txtPDinFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDinFin.Location = New System.Drawing.Point(204, 88)
        Me.txtPDinFin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDinFin.Name = "txtPDinFin"
        Me.txtPDinFin.ReadOnly = True
        Me.txtPDinFin.Size = New System.Drawing.Size(50, 20)
        Me.txtPDinFin.TabIndex = 29
        '
        'txtPest
        '
        Me.txtPest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPest.Location = New System.Drawing.Point(203, 112)
        Me.txtPest.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPest.Name = "txtPest"
        Me.txtPest.ReadOnly = True
        Me.txtPest.Size = New System.Drawing.Size(51, 20)
        Me.txtPest.TabIndex = 30
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(526, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 18)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Material"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(14, 37)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(40, 14)
        Me.Label6.TabIndex = 36
        Me.Label6.Text = "Caudal"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQ
        '
        Me.txtQ.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQ.Location = New System.Drawing.Point(59, 34)
        Me.txtQ.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQ.Name = "txtQ"
        Me.txtQ.ReadOnly = True
        Me.txtQ.Size = New System.Drawing.Size(51, 20)
        Me.txtQ.TabIndex = 34
        '
        'txtV
        '
        Me.txtV.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtV.Location = New System.Drawing.Point(169, 58)
        Me.txtV.Margin = New System.Windows.Forms.Padding(2)
        Me.txtV.Name = "txtV"
        Me.txtV.ReadOnly = True
        Me.txtV.Size = New System.Drawing.Size(51, 20)
        Me.txtV.TabIndex = 35
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(20, 61)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(145, 14)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "Velocidad (m/s)"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(19, 84)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(146, 17)
        Me.Label1.TabIndex = 40
        Me.Label1.Text = "Sup. Dominada (ha)"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSUP
        '
        Me.txtSUP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSUP.Location = New System.Drawing.Point(169, 82)
        Me.txtSUP.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSUP.Name = "txtSUP"
        Me.txtSUP.ReadOnly = True
        Me.txtSUP.Size = New System.Drawing.Size(51, 20)
        Me.txtSUP.TabIndex = 38
        '
        'txtQSup
        '
        Me.txtQSup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQSup.Location = New System.Drawing.Point(169, 34)
        Me.txtQSup.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQSup.Name = "txtQSup"
        Me.txtQSup.ReadOnly = True
        Me.txtQSup.Size = New System.Drawing.Size(51, 20)
        Me.txtQSup.TabIndex = 39
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(174, 14)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 14)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "(l/s/ha)"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(11, 118)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(126, 17)
        Me.Label9.TabIndex = 44
        Me.Label9.Text = "LEQ (m)"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtJ
        '
        Me.txtJ.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtJ.Location = New System.Drawing.Point(141, 66)
        Me.txtJ.Margin = New System.Windows.Forms.Padding(2)
        Me.txtJ.Name = "txtJ"
        Me.txtJ.ReadOnly = True
        Me.txtJ.Size = New System.Drawing.Size(51, 20)
        Me.txtJ.TabIndex = 42
        '
        'txtJL
        '
        Me.txtJL.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtJL.Location = New System.Drawing.Point(141, 42)
        Me.txtJL.Margin = New System.Windows.Forms.Padding(2)
        Me.txtJL.Name = "txtJL"
        Me.txtJL.ReadOnly = True
        Me.txtJL.Size = New System.Drawing.Size(51, 20)
        Me.txtJL.TabIndex = 43
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(5, 45)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(132, 14)
        Me.Label10.TabIndex = 41
        Me.Label10.Text = "Contínuas (m)"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(11, 69)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(126, 15)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "J (m/m)"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLEQ
        '
        Me.txtLEQ.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtLEQ.Location = New System.Drawing.Point(141, 115)
        Me.txtLEQ.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLEQ.Name = "txtLEQ"
        Me.txtLEQ.ReadOnly = True
        Me.txtLEQ.Size = New System.Drawing.Size(51, 20)
        Me.txtLEQ.TabIndex = 45
        '
        'txtL
        '
        Me.txtL.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtL.Location = New System.Drawing.Point(87, 47)
        Me.txtL.Margin = New System.Windows.Forms.Padding(2)
        Me.txtL.Name = "txtL"
        Me.txtL.ReadOnly = True
        Me.txtL.Size = New System.Drawing.Size(59, 20)
        Me.txtL.TabIndex = 48
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(11, 48)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 18)
        Me.Label12.TabIndex = 47
        Me.Label12.Text = "Longitud (m)"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDHTotal
        '
        Me.txtDHTotal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDHTotal.Location = New System.Drawing.Point(141, 18)
        Me.txtDHTotal.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDHTotal.Name = "txtDHTotal"
        Me.txtDHTotal.ReadOnly = True
        Me.txtDHTotal.Size = New System.Drawing.Size(51, 20)
        Me.txtDHTotal.TabIndex = 50
        '
        'labeldhtital
        '
        Me.labeldhtital.Location = New System.Drawing.Point(8, 21)
        Me.labeldhtital.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.labeldhtital.Name = "labeldhtital"
        Me.labeldhtital.Size = New System.Drawing.Size(129, 17)
        Me.labeldhtital.TabIndex = 49
        Me.labeldhtital.Text = "Totales (m)"
        Me.labeldhtital.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTIPUS
        '
        Me.txtTIPUS.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtTIPUS.Location = New System.Drawing.Point(150, 47)
        Me.txtTIPUS.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTIPUS.Name = "txtTIPUS"
        Me.txtTIPUS.ReadOnly = True
        Me.txtTIPUS.Size = New System.Drawing.Size(138, 20)
        Me.txtTIPUS.TabIndex = 51
        '
        'txtNINI
        '
        Me.txtNINI.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNINI.Location = New System.Drawing.Point(149, 40)
        Me.txtNINI.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNINI.Name = "txtNINI"
        Me.txtNINI.ReadOnly = True
        Me.txtNINI.Size = New System.Drawing.Size(51, 20)
        Me.txtNINI.TabIndex = 52
        '
        'txtNFin
        '
        Me.txtNFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNFin.Location = New System.Drawing.Point(203, 39)
        Me.txtNFin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNFin.Name = "txtNFin"
        Me.txtNFin.ReadOnly = True
        Me.txtNFin.Size = New System.Drawing.Size(51, 20)
        Me.txtNFin.TabIndex = 53
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(5, 91)
        Me.Label13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(140, 22)
        Me.Label13.TabIndex = 57
        Me.Label13.Text = "Pres. Dinamica (m)"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPDinIni
        '
        Me.txtPDinIni.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDinIni.Location = New System.Drawing.Point(149, 88)
        Me.txtPDinIni.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDinIni.Name = "txtPDinIni"
        Me.txtPDinIni.ReadOnly = True
        Me.txtPDinIni.Size = New System.Drawing.Size(51, 20)
        Me.txtPDinIni.TabIndex = 55
        '
        'txtPestIni
        '
        Me.txtPestIni.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPestIni.Location = New System.Drawing.Point(149, 112)
        Me.txtPestIni.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPestIni.Name = "txtPestIni"
        Me.txtPestIni.ReadOnly = True
        Me.txtPestIni.Size = New System.Drawing.Size(51, 20)
        Me.txtPestIni.TabIndex = 56
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(5, 115)
        Me.Label14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(140, 17)
        Me.Label14.TabIndex = 54
        Me.Label14.Text = "Pres. Estática (m)"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(5, 67)
        Me.Label15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(139, 22)
        Me.Label15.TabIndex = 61
        Me.Label15.Text = "Terreno (m)"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtZini
        '
        Me.txtZini.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtZini.Location = New System.Drawing.Point(149, 64)
        Me.txtZini.Margin = New System.Windows.Forms.Padding(2)
        Me.txtZini.Name = "txtZini"
        Me.txtZini.ReadOnly = True
        Me.txtZini.Size = New System.Drawing.Size(51, 20)
        Me.txtZini.TabIndex = 59
        '
        'txtZFin
        '
        Me.txtZFin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtZFin.Location = New System.Drawing.Point(203, 64)
        Me.txtZFin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtZFin.Name = "txtZFin"
        Me.txtZFin.ReadOnly = True
        Me.txtZFin.Size = New System.Drawing.Size(51, 20)
        Me.txtZFin.TabIndex = 60
        '
        'txtDHs
        '
        Me.txtDHs.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDHs.Location = New System.Drawing.Point(141, 90)
        Me.txtDHs.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDHs.Name = "txtDHs"
        Me.txtDHs.ReadOnly = True
        Me.txtDHs.Size = New System.Drawing.Size(51, 20)
        Me.txtDHs.TabIndex = 63
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(11, 93)
        Me.Label17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(126, 15)
        Me.Label17.TabIndex = 64
        Me.Label17.Text = "Singulares (m)"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(6, 43)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(138, 19)
        Me.Label18.TabIndex = 65
        Me.Label18.Text = "Nodos"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(159, 16)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 14)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Inicio"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(217, 16)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 14)
        Me.Label5.TabIndex = 67
        Me.Label5.Text = "Fin"
        '
        'GroupBoxPZ
        '
        Me.GroupBoxPZ.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBoxPZ.Controls.Add(Me.lblMax)
        Me.GroupBoxPZ.Controls.Add(Me.txtPEstMax)
        Me.GroupBoxPZ.Controls.Add(Me.txtZini)
        Me.GroupBoxPZ.Controls.Add(Me.Label5)
        Me.GroupBoxPZ.Controls.Add(Me.Label18)
        Me.GroupBoxPZ.Controls.Add(Me.txtPest)
        Me.GroupBoxPZ.Controls.Add(Me.Label2)
        Me.GroupBoxPZ.Controls.Add(Me.txtPDinFin)
        Me.GroupBoxPZ.Controls.Add(Me.Label14)
        Me.GroupBoxPZ.Controls.Add(Me.txtNFin)
        Me.GroupBoxPZ.Controls.Add(Me.txtPestIni)
        Me.GroupBoxPZ.Controls.Add(Me.txtPDinIni)
        Me.GroupBoxPZ.Controls.Add(Me.Label15)
        Me.GroupBoxPZ.Controls.Add(Me.txtNINI)
        Me.GroupBoxPZ.Controls.Add(Me.Label13)
        Me.GroupBoxPZ.Controls.Add(Me.txtZFin)
        Me.GroupBoxPZ.Location = New System.Drawing.Point(466, 16)
        Me.GroupBoxPZ.Name = "GroupBoxPZ"
        Me.GroupBoxPZ.Size = New System.Drawing.Size(317, 144)
        Me.GroupBoxPZ.TabIndex = 68
        Me.GroupBoxPZ.TabStop = False
        Me.GroupBoxPZ.Text = "Cotas/presiones"
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(272, 16)
        Me.lblMax.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(27, 14)
        Me.lblMax.TabIndex = 69
        Me.lblMax.Text = "Max"
        '
        'txtPEstMax
        '
        Me.txtPEstMax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPEstMax.Location = New System.Drawing.Point(258, 112)
        Me.txtPEstMax.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPEstMax.Name = "txtPEstMax"
        Me.txtPEstMax.ReadOnly = True
        Me.txtPEstMax.Size = New System.Drawing.Size(51, 20)
        Me.txtPEstMax.TabIndex = 68
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.Label36)
        Me.GroupBox2.Controls.Add(Me.txtSP_User)
        Me.GroupBox2.Controls.Add(Me.chkFijaTuberia)
        Me.GroupBox2.Controls.Add(Me.lblLab)
        Me.GroupBox2.Controls.Add(Me.txtLabel)
        Me.GroupBox2.Controls.Add(Me.cbxArcos)
        Me.GroupBox2.Controls.Add(Me.chkForceQ)
        Me.GroupBox2.Controls.Add(Me.txtVMax)
        Me.GroupBox2.Controls.Add(Me.cbxMaterial)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtL)
        Me.GroupBox2.Controls.Add(Me.lblTurno)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.txtQUser)
        Me.GroupBox2.Controls.Add(Me.txtVmin)
        Me.GroupBox2.Controls.Add(Me.lblVmin)
        Me.GroupBox2.Controls.Add(Me.txtTIPUS)
        Me.GroupBox2.Location = New System.Drawing.Point(4, 1)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(806, 76)
        Me.GroupBox2.TabIndex = 69
        Me.GroupBox2.TabStop = False
        '
        'chkFijaTuberia
        '
        Me.chkFijaTuberia.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkFijaTuberia.AutoSize = True
        Me.chkFijaTuberia.Location = New System.Drawing.Point(782, 50)
        Me.chkFijaTuberia.Name = "chkFijaTuberia"
        Me.chkFijaTuberia.Size = New System.Drawing.Size(15, 14)
        Me.chkFijaTuberia.TabIndex = 86
        Me.chkFijaTuberia.UseVisualStyleBackColor = True
        '
        'lblLab
        '
        Me.lblLab.Location = New System.Drawing.Point(171, 16)
        Me.lblLab.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLab.Name = "lblLab"
        Me.lblLab.Size = New System.Drawing.Size(43, 19)
        Me.lblLab.TabIndex = 85
        Me.lblLab.Text = "Label"
        Me.lblLab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtLabel
        '
        Me.txtLabel.BackColor = System.Drawing.Color.White
        Me.txtLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.Location = New System.Drawing.Point(218, 15)
        Me.txtLabel.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(152, 20)
        Me.txtLabel.TabIndex = 84
        '
        'cbxArcos
        '
        Me.cbxArcos.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxArcos.FormattingEnabled = True
        Me.cbxArcos.Location = New System.Drawing.Point(10, 14)
        Me.cbxArcos.Name = "cbxArcos"
        Me.cbxArcos.Size = New System.Drawing.Size(156, 22)
        Me.cbxArcos.TabIndex = 83
        '
        'chkForceQ
        '
        Me.chkForceQ.AutoSize = True
        Me.chkForceQ.Location = New System.Drawing.Point(489, 50)
        Me.chkForceQ.Name = "chkForceQ"
        Me.chkForceQ.Size = New System.Drawing.Size(15, 14)
        Me.chkForceQ.TabIndex = 82
        Me.chkForceQ.UseVisualStyleBackColor = True
        '
        'txtVMax
        '
        Me.txtVMax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVMax.BackColor = System.Drawing.Color.White
        Me.txtVMax.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVMax.Location = New System.Drawing.Point(764, 16)
        Me.txtVMax.Margin = New System.Windows.Forms.Padding(2)
        Me.txtVMax.Name = "txtVMax"
        Me.txtVMax.Size = New System.Drawing.Size(36, 20)
        Me.txtVMax.TabIndex = 79
        '
        'lblTurno
        '
        Me.lblTurno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTurno.Location = New System.Drawing.Point(292, 49)
        Me.lblTurno.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTurno.Name = "lblTurno"
        Me.lblTurno.Size = New System.Drawing.Size(142, 18)
        Me.lblTurno.TabIndex = 80
        Me.lblTurno.Text = "Forza Q de Diseño (l/s)"
        Me.lblTurno.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQUser
        '
        Me.txtQUser.BackColor = System.Drawing.Color.White
        Me.txtQUser.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQUser.Location = New System.Drawing.Point(438, 46)
        Me.txtQUser.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQUser.Name = "txtQUser"
        Me.txtQUser.Size = New System.Drawing.Size(46, 20)
        Me.txtQUser.TabIndex = 81
        '
        'txtVmin
        '
        Me.txtVmin.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtVmin.BackColor = System.Drawing.Color.White
        Me.txtVmin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtVmin.Location = New System.Drawing.Point(724, 16)
        Me.txtVmin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtVmin.Name = "txtVmin"
        Me.txtVmin.Size = New System.Drawing.Size(36, 20)
        Me.txtVmin.TabIndex = 77
        '
        'lblVmin
        '
        Me.lblVmin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblVmin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblVmin.Location = New System.Drawing.Point(538, 17)
        Me.lblVmin.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVmin.Name = "lblVmin"
        Me.lblVmin.Size = New System.Drawing.Size(182, 19)
        Me.lblVmin.TabIndex = 78
        Me.lblVmin.Text = "Restricción de Vel Min. / Max. (m/s)"
        Me.lblVmin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBoxQ
        '
        Me.GroupBoxQ.Controls.Add(Me.txtQm3h_PR)
        Me.GroupBoxQ.Controls.Add(Me.txtQls_PR)
        Me.GroupBoxQ.Controls.Add(Me.Label3)
        Me.GroupBoxQ.Controls.Add(Me.txtQSup_PR)
        Me.GroupBoxQ.Controls.Add(Me.Label19)
        Me.GroupBoxQ.Controls.Add(Me.Label16)
        Me.GroupBoxQ.Controls.Add(Me.txtQm3h)
        Me.GroupBoxQ.Controls.Add(Me.txtQ)
        Me.GroupBoxQ.Controls.Add(Me.Label6)
        Me.GroupBoxQ.Controls.Add(Me.Label7)
        Me.GroupBoxQ.Controls.Add(Me.txtV)
        Me.GroupBoxQ.Controls.Add(Me.Label8)
        Me.GroupBoxQ.Controls.Add(Me.txtSUP)
        Me.GroupBoxQ.Controls.Add(Me.Label1)
        Me.GroupBoxQ.Controls.Add(Me.txtQSup)
        Me.GroupBoxQ.Location = New System.Drawing.Point(224, 16)
        Me.GroupBoxQ.Name = "GroupBoxQ"
        Me.GroupBoxQ.Size = New System.Drawing.Size(236, 144)
        Me.GroupBoxQ.TabIndex = 70
        Me.GroupBoxQ.TabStop = False
        Me.GroupBoxQ.Text = "Flujo"
        '
        'txtQm3h_PR
        '
        Me.txtQm3h_PR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQm3h_PR.Location = New System.Drawing.Point(114, 116)
        Me.txtQm3h_PR.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQm3h_PR.Name = "txtQm3h_PR"
        Me.txtQm3h_PR.ReadOnly = True
        Me.txtQm3h_PR.Size = New System.Drawing.Size(51, 20)
        Me.txtQm3h_PR.TabIndex = 43
        '
        'txtQls_PR
        '
        Me.txtQls_PR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQls_PR.Location = New System.Drawing.Point(59, 116)
        Me.txtQls_PR.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQls_PR.Name = "txtQls_PR"
        Me.txtQls_PR.ReadOnly = True
        Me.txtQls_PR.Size = New System.Drawing.Size(51, 20)
        Me.txtQls_PR.TabIndex = 41
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(5, 112)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(55, 29)
        Me.Label3.TabIndex = 42
        Me.Label3.Text = "Caudal" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "PR"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtQSup_PR
        '
        Me.txtQSup_PR.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQSup_PR.Location = New System.Drawing.Point(169, 116)
        Me.txtQSup_PR.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQSup_PR.Name = "txtQSup_PR"
        Me.txtQSup_PR.ReadOnly = True
        Me.txtQSup_PR.Size = New System.Drawing.Size(51, 20)
        Me.txtQSup_PR.TabIndex = 44
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(69, 14)
        Me.Label19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(26, 14)
        Me.Label19.TabIndex = 40
        Me.Label19.Text = "(l/s)"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(121, 14)
        Me.Label16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(38, 14)
        Me.Label16.TabIndex = 38
        Me.Label16.Text = "(m3/h)"
        '
        'txtQm3h
        '
        Me.txtQm3h.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQm3h.Location = New System.Drawing.Point(114, 34)
        Me.txtQm3h.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQm3h.Name = "txtQm3h"
        Me.txtQm3h.ReadOnly = True
        Me.txtQm3h.Size = New System.Drawing.Size(51, 20)
        Me.txtQm3h.TabIndex = 37
        '
        'GroupBoxDH
        '
        Me.GroupBoxDH.Controls.Add(Me.txtJL)
        Me.GroupBoxDH.Controls.Add(Me.Label10)
        Me.GroupBoxDH.Controls.Add(Me.Label11)
        Me.GroupBoxDH.Controls.Add(Me.txtJ)
        Me.GroupBoxDH.Controls.Add(Me.Label17)
        Me.GroupBoxDH.Controls.Add(Me.txtDHs)
        Me.GroupBoxDH.Controls.Add(Me.Label9)
        Me.GroupBoxDH.Controls.Add(Me.txtDHTotal)
        Me.GroupBoxDH.Controls.Add(Me.txtLEQ)
        Me.GroupBoxDH.Controls.Add(Me.labeldhtital)
        Me.GroupBoxDH.Location = New System.Drawing.Point(6, 16)
        Me.GroupBoxDH.Name = "GroupBoxDH"
        Me.GroupBoxDH.Size = New System.Drawing.Size(212, 144)
        Me.GroupBoxDH.TabIndex = 71
        Me.GroupBoxDH.TabStop = False
        Me.GroupBoxDH.Text = "Perdidas de Carga"
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(6, 6)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(796, 348)
        Me.TabControl1.TabIndex = 76
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.lblDNCandidatos)
        Me.TabPage1.Controls.Add(Me.DataGridView3)
        Me.TabPage1.Controls.Add(Me.GroupBoxDH)
        Me.TabPage1.Controls.Add(Me.GroupBoxPZ)
        Me.TabPage1.Controls.Add(Me.GroupBoxQ)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(788, 321)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Dimensionamiento"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'lblDNCandidatos
        '
        Me.lblDNCandidatos.AutoSize = True
        Me.lblDNCandidatos.Location = New System.Drawing.Point(11, 172)
        Me.lblDNCandidatos.Name = "lblDNCandidatos"
        Me.lblDNCandidatos.Size = New System.Drawing.Size(106, 14)
        Me.lblDNCandidatos.TabIndex = 76
        Me.lblDNCandidatos.Text = "Tuberias Candidatas"
        '
        'DataGridView3
        '
        Me.DataGridView3.AllowUserToAddRows = False
        Me.DataGridView3.AllowUserToDeleteRows = False
        Me.DataGridView3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView3.Location = New System.Drawing.Point(6, 189)
        Me.DataGridView3.Name = "DataGridView3"
        Me.DataGridView3.ReadOnly = True
        Me.DataGridView3.Size = New System.Drawing.Size(776, 129)
        Me.DataGridView3.TabIndex = 75
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.SplitContainer1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(788, 321)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Caudales de diseño"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label23)
        Me.SplitContainer1.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label30)
        Me.SplitContainer1.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SplitContainer1.Size = New System.Drawing.Size(782, 315)
        Me.SplitContainer1.SplitterDistance = 171
        Me.SplitContainer1.TabIndex = 35
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.NullValue = Nothing
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Month, Me.NTomas, Me.QMed, Me.Column1, Me.Qac, Me.QClem, Me.Sup, Me.Qesp})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.NullValue = "-"
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridView1.Location = New System.Drawing.Point(6, 17)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.RowHeadersVisible = False
        Me.DataGridView1.Size = New System.Drawing.Size(769, 147)
        Me.DataGridView1.TabIndex = 1
        '
        'Month
        '
        Me.Month.HeaderText = "Mes"
        Me.Month.Name = "Month"
        Me.Month.ReadOnly = True
        Me.Month.Width = 52
        '
        'NTomas
        '
        Me.NTomas.HeaderText = "Nº Tomas"
        Me.NTomas.Name = "NTomas"
        Me.NTomas.ReadOnly = True
        Me.NTomas.Width = 60
        '
        'QMed
        '
        Me.QMed.HeaderText = "Q Medio (l/s)"
        Me.QMed.Name = "QMed"
        Me.QMed.ReadOnly = True
        Me.QMed.Width = 80
        '
        'Column1
        '
        Me.Column1.HeaderText = "Variancia (σ²)"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.Width = 80
        '
        'Qac
        '
        Me.Qac.HeaderText = "Q Acumulado (l/s)"
        Me.Qac.Name = "Qac"
        Me.Qac.ReadOnly = True
        Me.Qac.Width = 80
        '
        'QClem
        '
        Me.QClem.HeaderText = "Q Clèment (l/s)"
        Me.QClem.Name = "QClem"
        Me.QClem.ReadOnly = True
        Me.QClem.Width = 80
        '
        'Sup
        '
        Me.Sup.HeaderText = "Superficie (ha)"
        Me.Sup.Name = "Sup"
        Me.Sup.ReadOnly = True
        Me.Sup.Width = 80
        '
        'Qesp
        '
        Me.Qesp.HeaderText = "Q Especifico (l/s/ha)"
        Me.Qesp.Name = "Qesp"
        Me.Qesp.ReadOnly = True
        Me.Qesp.Width = 80
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(3, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(108, 14)
        Me.Label23.TabIndex = 33
        Me.Label23.Text = "Caudales a demanda"
        '
        'DataGridView2
        '
        Me.DataGridView2.AllowUserToAddRows = False
        Me.DataGridView2.AllowUserToDeleteRows = False
        Me.DataGridView2.AllowUserToOrderColumns = True
        Me.DataGridView2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView2.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.NullValue = Nothing
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8})
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.NullValue = "-"
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView2.Location = New System.Drawing.Point(6, 17)
        Me.DataGridView2.Name = "DataGridView2"
        Me.DataGridView2.ReadOnly = True
        Me.DataGridView2.RowHeadersVisible = False
        Me.DataGridView2.Size = New System.Drawing.Size(769, 116)
        Me.DataGridView2.TabIndex = 2
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Turno"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 60
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Nº Tomas"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 72
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Caudal (l/s)"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 80
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "Superficie (ha)"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 96
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "Q Especifico (l/s/ha)"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 119
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(3, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(95, 14)
        Me.Label30.TabIndex = 34
        Me.Label30.Text = "Caudales a turnos"
        '
        'TabControl2
        '
        Me.TabControl2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Controls.Add(Me.TabPage5)
        Me.TabControl2.Location = New System.Drawing.Point(4, 83)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(816, 397)
        Me.TabControl2.TabIndex = 77
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.TabControl1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(808, 370)
        Me.TabPage4.TabIndex = 0
        Me.TabPage4.Text = "Diseño"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.Label34)
        Me.TabPage5.Controls.Add(Me.cbxEN_Status)
        Me.TabPage5.Controls.Add(Me.cmdUpdatePressure)
        Me.TabPage5.Controls.Add(Me.txtIter)
        Me.TabPage5.Controls.Add(Me.txtSerie)
        Me.TabPage5.Controls.Add(Me.Label33)
        Me.TabPage5.Controls.Add(Me.GroupBoxP_EN)
        Me.TabPage5.Controls.Add(Me.GroupBoxQ_EN)
        Me.TabPage5.Controls.Add(Me.GroupBoxDH_EN)
        Me.TabPage5.Location = New System.Drawing.Point(4, 23)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage5.Size = New System.Drawing.Size(808, 370)
        Me.TabPage5.TabIndex = 1
        Me.TabPage5.Text = "Análisis"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(428, 15)
        Me.Label34.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(133, 19)
        Me.Label34.TabIndex = 83
        Me.Label34.Text = "EN_Status"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label34.Visible = False
        '
        'cbxEN_Status
        '
        Me.cbxEN_Status.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbxEN_Status.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxEN_Status.FormattingEnabled = True
        Me.cbxEN_Status.Location = New System.Drawing.Point(566, 13)
        Me.cbxEN_Status.Name = "cbxEN_Status"
        Me.cbxEN_Status.Size = New System.Drawing.Size(191, 22)
        Me.cbxEN_Status.TabIndex = 82
        Me.cbxEN_Status.Visible = False
        '
        'cmdUpdatePressure
        '
        Me.cmdUpdatePressure.Location = New System.Drawing.Point(611, 196)
        Me.cmdUpdatePressure.Name = "cmdUpdatePressure"
        Me.cmdUpdatePressure.Size = New System.Drawing.Size(146, 29)
        Me.cmdUpdatePressure.TabIndex = 81
        Me.cmdUpdatePressure.Text = "Recalcular Presiones"
        Me.cmdUpdatePressure.UseVisualStyleBackColor = True
        '
        'txtIter
        '
        Me.txtIter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIter.Location = New System.Drawing.Point(196, 15)
        Me.txtIter.Margin = New System.Windows.Forms.Padding(2)
        Me.txtIter.Name = "txtIter"
        Me.txtIter.ReadOnly = True
        Me.txtIter.Size = New System.Drawing.Size(46, 20)
        Me.txtIter.TabIndex = 80
        '
        'txtSerie
        '
        Me.txtSerie.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSerie.Location = New System.Drawing.Point(146, 15)
        Me.txtSerie.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.ReadOnly = True
        Me.txtSerie.Size = New System.Drawing.Size(46, 20)
        Me.txtSerie.TabIndex = 79
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(9, 15)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(133, 19)
        Me.Label33.TabIndex = 78
        Me.Label33.Text = "Escenario"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBoxP_EN
        '
        Me.GroupBoxP_EN.Controls.Add(Me.Label31)
        Me.GroupBoxP_EN.Controls.Add(Me.Label32)
        Me.GroupBoxP_EN.Controls.Add(Me.txtPdinFin_EN)
        Me.GroupBoxP_EN.Controls.Add(Me.Label35)
        Me.GroupBoxP_EN.Controls.Add(Me.txtPDinIni_EN)
        Me.GroupBoxP_EN.Location = New System.Drawing.Point(521, 46)
        Me.GroupBoxP_EN.Name = "GroupBoxP_EN"
        Me.GroupBoxP_EN.Size = New System.Drawing.Size(236, 144)
        Me.GroupBoxP_EN.TabIndex = 77
        Me.GroupBoxP_EN.TabStop = False
        Me.GroupBoxP_EN.Text = "Presiones"
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(179, 20)
        Me.Label31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(21, 14)
        Me.Label31.TabIndex = 71
        Me.Label31.Text = "Fin"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(121, 20)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(31, 14)
        Me.Label32.TabIndex = 70
        Me.Label32.Text = "Inicio"
        '
        'txtPdinFin_EN
        '
        Me.txtPdinFin_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPdinFin_EN.Location = New System.Drawing.Point(168, 39)
        Me.txtPdinFin_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPdinFin_EN.Name = "txtPdinFin_EN"
        Me.txtPdinFin_EN.ReadOnly = True
        Me.txtPdinFin_EN.Size = New System.Drawing.Size(50, 20)
        Me.txtPdinFin_EN.TabIndex = 68
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(7, 42)
        Me.Label35.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(102, 14)
        Me.Label35.TabIndex = 57
        Me.Label35.Text = "Pres. Dinamica (m)"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPDinIni_EN
        '
        Me.txtPDinIni_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDinIni_EN.Location = New System.Drawing.Point(113, 39)
        Me.txtPDinIni_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDinIni_EN.Name = "txtPDinIni_EN"
        Me.txtPDinIni_EN.ReadOnly = True
        Me.txtPDinIni_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtPDinIni_EN.TabIndex = 69
        '
        'GroupBoxQ_EN
        '
        Me.GroupBoxQ_EN.Controls.Add(Me.Label25)
        Me.GroupBoxQ_EN.Controls.Add(Me.Label26)
        Me.GroupBoxQ_EN.Controls.Add(Me.txtQm3h_EN)
        Me.GroupBoxQ_EN.Controls.Add(Me.txtQ_EN)
        Me.GroupBoxQ_EN.Controls.Add(Me.Label27)
        Me.GroupBoxQ_EN.Controls.Add(Me.Label28)
        Me.GroupBoxQ_EN.Controls.Add(Me.txtV_EN)
        Me.GroupBoxQ_EN.Controls.Add(Me.Label29)
        Me.GroupBoxQ_EN.Controls.Add(Me.txtQsup_EN)
        Me.GroupBoxQ_EN.Location = New System.Drawing.Point(243, 46)
        Me.GroupBoxQ_EN.Name = "GroupBoxQ_EN"
        Me.GroupBoxQ_EN.Size = New System.Drawing.Size(241, 144)
        Me.GroupBoxQ_EN.TabIndex = 76
        Me.GroupBoxQ_EN.TabStop = False
        Me.GroupBoxQ_EN.Text = "Flujo"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(69, 20)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(26, 14)
        Me.Label25.TabIndex = 40
        Me.Label25.Text = "(l/s)"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(119, 20)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(38, 14)
        Me.Label26.TabIndex = 38
        Me.Label26.Text = "(m3/h)"
        '
        'txtQm3h_EN
        '
        Me.txtQm3h_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQm3h_EN.Location = New System.Drawing.Point(112, 39)
        Me.txtQm3h_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQm3h_EN.Name = "txtQm3h_EN"
        Me.txtQm3h_EN.ReadOnly = True
        Me.txtQm3h_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtQm3h_EN.TabIndex = 37
        '
        'txtQ_EN
        '
        Me.txtQ_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQ_EN.Location = New System.Drawing.Point(57, 39)
        Me.txtQ_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQ_EN.Name = "txtQ_EN"
        Me.txtQ_EN.ReadOnly = True
        Me.txtQ_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtQ_EN.TabIndex = 34
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(13, 42)
        Me.Label27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(40, 14)
        Me.Label27.TabIndex = 36
        Me.Label27.Text = "Caudal"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(15, 81)
        Me.Label28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(147, 14)
        Me.Label28.TabIndex = 33
        Me.Label28.Text = "Velocidad (m/s)"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtV_EN
        '
        Me.txtV_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtV_EN.Location = New System.Drawing.Point(166, 78)
        Me.txtV_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtV_EN.Name = "txtV_EN"
        Me.txtV_EN.ReadOnly = True
        Me.txtV_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtV_EN.TabIndex = 35
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(171, 20)
        Me.Label29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(41, 14)
        Me.Label29.TabIndex = 37
        Me.Label29.Text = "(l/s/ha)"
        '
        'txtQsup_EN
        '
        Me.txtQsup_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQsup_EN.Location = New System.Drawing.Point(167, 39)
        Me.txtQsup_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQsup_EN.Name = "txtQsup_EN"
        Me.txtQsup_EN.ReadOnly = True
        Me.txtQsup_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtQsup_EN.TabIndex = 39
        '
        'GroupBoxDH_EN
        '
        Me.GroupBoxDH_EN.Controls.Add(Me.txtJL_EN)
        Me.GroupBoxDH_EN.Controls.Add(Me.Label20)
        Me.GroupBoxDH_EN.Controls.Add(Me.Label21)
        Me.GroupBoxDH_EN.Controls.Add(Me.txtJ_EN)
        Me.GroupBoxDH_EN.Controls.Add(Me.Label22)
        Me.GroupBoxDH_EN.Controls.Add(Me.txtDHs_EN)
        Me.GroupBoxDH_EN.Controls.Add(Me.txtDHTotal_EN)
        Me.GroupBoxDH_EN.Controls.Add(Me.Label24)
        Me.GroupBoxDH_EN.Location = New System.Drawing.Point(6, 46)
        Me.GroupBoxDH_EN.Name = "GroupBoxDH_EN"
        Me.GroupBoxDH_EN.Size = New System.Drawing.Size(204, 144)
        Me.GroupBoxDH_EN.TabIndex = 75
        Me.GroupBoxDH_EN.TabStop = False
        Me.GroupBoxDH_EN.Text = "Perdidas de Carga"
        '
        'txtJL_EN
        '
        Me.txtJL_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtJL_EN.Location = New System.Drawing.Point(141, 51)
        Me.txtJL_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtJL_EN.Name = "txtJL_EN"
        Me.txtJL_EN.ReadOnly = True
        Me.txtJL_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtJL_EN.TabIndex = 43
        Me.txtJL_EN.Visible = False
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(14, 54)
        Me.Label20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(123, 17)
        Me.Label20.TabIndex = 41
        Me.Label20.Text = "Contínuas (m)"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label20.Visible = False
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(17, 78)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(120, 20)
        Me.Label21.TabIndex = 46
        Me.Label21.Text = "J (m/m)"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label21.Visible = False
        '
        'txtJ_EN
        '
        Me.txtJ_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtJ_EN.Location = New System.Drawing.Point(141, 75)
        Me.txtJ_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtJ_EN.Name = "txtJ_EN"
        Me.txtJ_EN.ReadOnly = True
        Me.txtJ_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtJ_EN.TabIndex = 42
        Me.txtJ_EN.Visible = False
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(20, 102)
        Me.Label22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(117, 17)
        Me.Label22.TabIndex = 64
        Me.Label22.Text = "Singulares (m)"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label22.Visible = False
        '
        'txtDHs_EN
        '
        Me.txtDHs_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDHs_EN.Location = New System.Drawing.Point(141, 99)
        Me.txtDHs_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDHs_EN.Name = "txtDHs_EN"
        Me.txtDHs_EN.ReadOnly = True
        Me.txtDHs_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtDHs_EN.TabIndex = 63
        Me.txtDHs_EN.Visible = False
        '
        'txtDHTotal_EN
        '
        Me.txtDHTotal_EN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDHTotal_EN.Location = New System.Drawing.Point(141, 27)
        Me.txtDHTotal_EN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDHTotal_EN.Name = "txtDHTotal_EN"
        Me.txtDHTotal_EN.ReadOnly = True
        Me.txtDHTotal_EN.Size = New System.Drawing.Size(51, 20)
        Me.txtDHTotal_EN.TabIndex = 50
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(14, 30)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(123, 17)
        Me.Label24.TabIndex = 49
        Me.Label24.Text = "Totales (m)"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkRecuperarseleccion
        '
        Me.lnkRecuperarseleccion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkRecuperarseleccion.AutoSize = True
        Me.lnkRecuperarseleccion.Location = New System.Drawing.Point(212, 491)
        Me.lnkRecuperarseleccion.Name = "lnkRecuperarseleccion"
        Me.lnkRecuperarseleccion.Size = New System.Drawing.Size(108, 14)
        Me.lnkRecuperarseleccion.TabIndex = 79
        Me.lnkRecuperarseleccion.TabStop = True
        Me.lnkRecuperarseleccion.Text = "Recuperar Selección"
        Me.lnkRecuperarseleccion.Visible = False
        '
        'chkCenterMap
        '
        Me.chkCenterMap.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkCenterMap.AutoSize = True
        Me.chkCenterMap.Location = New System.Drawing.Point(8, 490)
        Me.chkCenterMap.Name = "chkCenterMap"
        Me.chkCenterMap.Size = New System.Drawing.Size(91, 18)
        Me.chkCenterMap.TabIndex = 78
        Me.chkCenterMap.Text = "Centrar mapa"
        Me.chkCenterMap.UseVisualStyleBackColor = True
        '
        'txtSP_User
        '
        Me.txtSP_User.BackColor = System.Drawing.Color.White
        Me.txtSP_User.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSP_User.Location = New System.Drawing.Point(489, 15)
        Me.txtSP_User.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSP_User.Name = "txtSP_User"
        Me.txtSP_User.Size = New System.Drawing.Size(45, 20)
        Me.txtSP_User.TabIndex = 87
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.Location = New System.Drawing.Point(375, 15)
        Me.Label36.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(110, 18)
        Me.Label36.TabIndex = 88
        Me.Label36.Text = "Sobre Presion  (m)"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmTuberiasInfo
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(825, 519)
        Me.Controls.Add(Me.lnkRecuperarseleccion)
        Me.Controls.Add(Me.chkCenterMap)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.cmdOK)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmTuberiasInfo"
        Me.ShowInTaskbar = False
        Me.Text = "Información Tuberia"
        Me.GroupBoxPZ.ResumeLayout(False)
        Me.GroupBoxPZ.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBoxQ.ResumeLayout(False)
        Me.GroupBoxQ.PerformLayout()
        Me.GroupBoxDH.ResumeLayout(False)
        Me.GroupBoxDH.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.DataGridView3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.GroupBoxP_EN.ResumeLayout(False)
        Me.GroupBoxP_EN.PerformLayout()
        Me.GroupBoxQ_EN.ResumeLayout(False)
        Me.GroupBoxQ_EN.PerformLayout()
        Me.GroupBoxDH_EN.ResumeLayout(False)
        Me.GroupBoxDH_EN.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cbxMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents txtPDinFin As System.Windows.Forms.TextBox
    Friend WithEvents txtPest As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtQ As System.Windows.Forms.TextBox
    Friend WithEvents txtV As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtSUP As System.Windows.Forms.TextBox
    Friend WithEvents txtQSup As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtJ As System.Windows.Forms.TextBox
    Friend WithEvents txtJL As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtLEQ As System.Windows.Forms.TextBox
    Friend WithEvents txtL As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtDHTotal As System.Windows.Forms.TextBox
    Friend WithEvents labeldhtital As System.Windows.Forms.Label
    Friend WithEvents txtTIPUS As System.Windows.Forms.TextBox
    Friend WithEvents txtNINI As System.Windows.Forms.TextBox
    Friend WithEvents txtNFin As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents txtPDinIni As System.Windows.Forms.TextBox
    Friend WithEvents txtPestIni As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtZini As System.Windows.Forms.TextBox
    Friend WithEvents txtZFin As System.Windows.Forms.TextBox
    Friend WithEvents txtDHs As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxPZ As System.Windows.Forms.GroupBox
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents txtPEstMax As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFijaTuberia As System.Windows.Forms.CheckBox
    Friend WithEvents lblLab As System.Windows.Forms.Label
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents cbxArcos As System.Windows.Forms.ComboBox
    Friend WithEvents chkForceQ As System.Windows.Forms.CheckBox
    Friend WithEvents txtVMax As System.Windows.Forms.TextBox
    Friend WithEvents lblTurno As System.Windows.Forms.Label
    Friend WithEvents txtQUser As System.Windows.Forms.TextBox
    Friend WithEvents txtVmin As System.Windows.Forms.TextBox
    Friend WithEvents lblVmin As System.Windows.Forms.Label
    Friend WithEvents GroupBoxQ As System.Windows.Forms.GroupBox
    Friend WithEvents txtQm3h_PR As System.Windows.Forms.TextBox
    Friend WithEvents txtQls_PR As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtQSup_PR As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtQm3h As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxDH As System.Windows.Forms.GroupBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents lblDNCandidatos As System.Windows.Forms.Label
    Friend WithEvents DataGridView3 As System.Windows.Forms.DataGridView
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Month As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents NTomas As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QMed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Qac As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents QClem As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Sup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Qesp As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents DataGridView2 As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents cbxEN_Status As System.Windows.Forms.ComboBox
    Friend WithEvents cmdUpdatePressure As System.Windows.Forms.Button
    Friend WithEvents txtIter As System.Windows.Forms.TextBox
    Friend WithEvents txtSerie As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents GroupBoxP_EN As System.Windows.Forms.GroupBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtPdinFin_EN As System.Windows.Forms.TextBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtPDinIni_EN As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxQ_EN As System.Windows.Forms.GroupBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtQm3h_EN As System.Windows.Forms.TextBox
    Friend WithEvents txtQ_EN As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtV_EN As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtQsup_EN As System.Windows.Forms.TextBox
    Friend WithEvents GroupBoxDH_EN As System.Windows.Forms.GroupBox
    Friend WithEvents txtJL_EN As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtJ_EN As System.Windows.Forms.TextBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtDHs_EN As System.Windows.Forms.TextBox
    Friend WithEvents txtDHTotal_EN As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents lnkRecuperarseleccion As System.Windows.Forms.LinkLabel
    Friend WithEvents chkCenterMap As System.Windows.Forms.CheckBox
    Friend WithEvents txtSP_User As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
End Class
