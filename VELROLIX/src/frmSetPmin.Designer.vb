<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetPmin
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.txtPminAuto = New System.Windows.Forms.TextBox()
        Me.txtPest = New System.Windows.Forms.TextBox()
        Me.txtPDin = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.lblPmin = New System.Windows.Forms.Label()
        Me.txtPmin = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdCrearRasterPresiones = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmdBuscaPtZ = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtH = New System.Windows.Forms.TextBox()
        Me.txtdZ = New System.Windows.Forms.TextBox()
        Me.txtJL = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkFusionar = New System.Windows.Forms.CheckBox()
        Me.optPmin = New System.Windows.Forms.RadioButton()
        Me.optDin = New System.Windows.Forms.RadioButton()
        Me.txtAgrup = New System.Windows.Forms.TextBox()
        Me.txtNExplot = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtIDReg = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtQls = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtQm3h = New System.Windows.Forms.TextBox()
        Me.txtDN = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtQMin = New System.Windows.Forms.TextBox()
        Me.txtQMax = New System.Windows.Forms.TextBox()
        Me.txtANetaM = New System.Windows.Forms.TextBox()
        Me.txtANeta = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkForceP = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.chkForceQ = New System.Windows.Forms.CheckBox()
        Me.txtP = New System.Windows.Forms.TextBox()
        Me.txtZ = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtTurno = New System.Windows.Forms.TextBox()
        Me.lblTurno = New System.Windows.Forms.Label()
        Me.cbxToma = New System.Windows.Forms.ComboBox()
        Me.txtLabel = New System.Windows.Forms.TextBox()
        Me.chkCenterMap = New System.Windows.Forms.CheckBox()
        Me.lblRed = New System.Windows.Forms.Label()
        Me.txtEN_Status = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtdPMin = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkUpdatePminToPminAuto = New System.Windows.Forms.CheckBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.chkUsarQClem = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtImport = New System.Windows.Forms.TextBox()
        Me.txtImportHa = New System.Windows.Forms.TextBox()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.cmdMove = New System.Windows.Forms.Button()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.txtQnLimitM3H = New System.Windows.Forms.TextBox()
        Me.txtQnLimitLS = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtPEstHid = New System.Windows.Forms.TextBox()
        Me.txtPServeiToma = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtdpMax = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtPReqTomaPar = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtdHTerc = New System.Windows.Forms.TextBox()
        Me.txtdZTerc = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtPDInHid = New System.Windows.Forms.TextBox()
        Me.txtPTarat = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.txtExcess = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtIter = New System.Windows.Forms.TextBox()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.chkUpdatePressure = New System.Windows.Forms.CheckBox()
        Me.lblPRES = New System.Windows.Forms.Label()
        Me.txtPRES = New System.Windows.Forms.TextBox()
        Me.txtDEM = New System.Windows.Forms.TextBox()
        Me.lblDemand = New System.Windows.Forms.Label()
        Me.txtDEF = New System.Windows.Forms.TextBox()
        Me.lblDEF = New System.Windows.Forms.Label()
        Me.cmdUpdatePressure = New System.Windows.Forms.Button()
        Me.lblLabel = New System.Windows.Forms.Label()
        Me.lnkRecuperarseleccion = New System.Windows.Forms.LinkLabel()
        Me.txtSector = New System.Windows.Forms.TextBox()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtPminAuto
        '
        Me.txtPminAuto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPminAuto.Location = New System.Drawing.Point(205, 90)
        Me.txtPminAuto.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPminAuto.Name = "txtPminAuto"
        Me.txtPminAuto.ReadOnly = True
        Me.txtPminAuto.Size = New System.Drawing.Size(46, 20)
        Me.txtPminAuto.TabIndex = 7
        '
        'txtPest
        '
        Me.txtPest.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPest.Location = New System.Drawing.Point(205, 18)
        Me.txtPest.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPest.Name = "txtPest"
        Me.txtPest.ReadOnly = True
        Me.txtPest.Size = New System.Drawing.Size(46, 20)
        Me.txtPest.TabIndex = 11
        '
        'txtPDin
        '
        Me.txtPDin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDin.Location = New System.Drawing.Point(205, 44)
        Me.txtPDin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDin.Name = "txtPDin"
        Me.txtPDin.ReadOnly = True
        Me.txtPDin.Size = New System.Drawing.Size(46, 20)
        Me.txtPDin.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(193, 17)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Presión Estática (m)"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblPmin
        '
        Me.lblPmin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPmin.Location = New System.Drawing.Point(317, 9)
        Me.lblPmin.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPmin.Name = "lblPmin"
        Me.lblPmin.Size = New System.Drawing.Size(51, 19)
        Me.lblPmin.TabIndex = 12
        Me.lblPmin.Text = "PMin:"
        Me.lblPmin.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPmin
        '
        Me.txtPmin.BackColor = System.Drawing.Color.White
        Me.txtPmin.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPmin.Location = New System.Drawing.Point(372, 8)
        Me.txtPmin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPmin.Name = "txtPmin"
        Me.txtPmin.Size = New System.Drawing.Size(46, 20)
        Me.txtPmin.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(494, 388)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(93, 26)
        Me.cmdOK.TabIndex = 14
        Me.cmdOK.Text = "Guardar"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdCrearRasterPresiones
        '
        Me.cmdCrearRasterPresiones.Image = Global.VELROLIX.My.Resources.Resources.FolderWhite16
        Me.cmdCrearRasterPresiones.Location = New System.Drawing.Point(236, 76)
        Me.cmdCrearRasterPresiones.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmdCrearRasterPresiones.Name = "cmdCrearRasterPresiones"
        Me.cmdCrearRasterPresiones.Size = New System.Drawing.Size(26, 26)
        Me.cmdCrearRasterPresiones.TabIndex = 26
        Me.cmdCrearRasterPresiones.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(193, 18)
        Me.Label2.TabIndex = 25
        Me.Label2.Text = "Presión Dinamica (m)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(203, 71)
        Me.Label12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 14)
        Me.Label12.TabIndex = 32
        Me.Label12.Text = "PminAuto"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(60, 71)
        Me.Label11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(22, 14)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "J*L"
        '
        'cmdBuscaPtZ
        '
        Me.cmdBuscaPtZ.Image = Global.VELROLIX.My.Resources.Resources.LocationsSymbolized_A16
        Me.cmdBuscaPtZ.Location = New System.Drawing.Point(224, 115)
        Me.cmdBuscaPtZ.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmdBuscaPtZ.Name = "cmdBuscaPtZ"
        Me.cmdBuscaPtZ.Size = New System.Drawing.Size(25, 24)
        Me.cmdBuscaPtZ.TabIndex = 26
        Me.cmdBuscaPtZ.UseVisualStyleBackColor = True
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(159, 71)
        Me.Label10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(14, 14)
        Me.Label10.TabIndex = 40
        Me.Label10.Text = "H"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(192, 93)
        Me.Label9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(13, 14)
        Me.Label9.TabIndex = 39
        Me.Label9.Text = "="
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(136, 93)
        Me.Label8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(13, 14)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "+"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(88, 93)
        Me.Label4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(13, 14)
        Me.Label4.TabIndex = 37
        Me.Label4.Text = "+"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(106, 71)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(20, 14)
        Me.Label3.TabIndex = 36
        Me.Label3.Text = "dZ"
        '
        'txtH
        '
        Me.txtH.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtH.Location = New System.Drawing.Point(150, 90)
        Me.txtH.Margin = New System.Windows.Forms.Padding(2)
        Me.txtH.Name = "txtH"
        Me.txtH.ReadOnly = True
        Me.txtH.Size = New System.Drawing.Size(33, 20)
        Me.txtH.TabIndex = 35
        '
        'txtdZ
        '
        Me.txtdZ.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtdZ.Location = New System.Drawing.Point(100, 90)
        Me.txtdZ.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdZ.Name = "txtdZ"
        Me.txtdZ.ReadOnly = True
        Me.txtdZ.Size = New System.Drawing.Size(32, 20)
        Me.txtdZ.TabIndex = 34
        '
        'txtJL
        '
        Me.txtJL.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtJL.Location = New System.Drawing.Point(55, 90)
        Me.txtJL.Margin = New System.Windows.Forms.Padding(2)
        Me.txtJL.Name = "txtJL"
        Me.txtJL.ReadOnly = True
        Me.txtJL.Size = New System.Drawing.Size(32, 20)
        Me.txtJL.TabIndex = 33
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkFusionar)
        Me.GroupBox2.Controls.Add(Me.optPmin)
        Me.GroupBox2.Controls.Add(Me.optDin)
        Me.GroupBox2.Controls.Add(Me.cmdCrearRasterPresiones)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 153)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(269, 106)
        Me.GroupBox2.TabIndex = 26
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Crear capa presiones disponibles"
        '
        'chkFusionar
        '
        Me.chkFusionar.AutoSize = True
        Me.chkFusionar.Location = New System.Drawing.Point(158, 80)
        Me.chkFusionar.Name = "chkFusionar"
        Me.chkFusionar.Size = New System.Drawing.Size(68, 18)
        Me.chkFusionar.TabIndex = 50
        Me.chkFusionar.Text = "Fusionar"
        Me.chkFusionar.UseVisualStyleBackColor = True
        '
        'optPmin
        '
        Me.optPmin.AutoSize = True
        Me.optPmin.Location = New System.Drawing.Point(12, 46)
        Me.optPmin.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.optPmin.Name = "optPmin"
        Me.optPmin.Size = New System.Drawing.Size(157, 18)
        Me.optPmin.TabIndex = 49
        Me.optPmin.TabStop = True
        Me.optPmin.Text = "Presión de Consigna (PMin)"
        Me.optPmin.UseVisualStyleBackColor = True
        '
        'optDin
        '
        Me.optDin.AutoSize = True
        Me.optDin.Location = New System.Drawing.Point(12, 22)
        Me.optDin.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.optDin.Name = "optDin"
        Me.optDin.Size = New System.Drawing.Size(107, 18)
        Me.optDin.TabIndex = 48
        Me.optDin.Text = "Presión Dinàmica"
        Me.optDin.UseVisualStyleBackColor = True
        '
        'txtAgrup
        '
        Me.txtAgrup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtAgrup.Location = New System.Drawing.Point(137, 16)
        Me.txtAgrup.Margin = New System.Windows.Forms.Padding(2)
        Me.txtAgrup.Name = "txtAgrup"
        Me.txtAgrup.ReadOnly = True
        Me.txtAgrup.Size = New System.Drawing.Size(84, 20)
        Me.txtAgrup.TabIndex = 28
        '
        'txtNExplot
        '
        Me.txtNExplot.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtNExplot.Location = New System.Drawing.Point(227, 16)
        Me.txtNExplot.Margin = New System.Windows.Forms.Padding(2)
        Me.txtNExplot.Name = "txtNExplot"
        Me.txtNExplot.ReadOnly = True
        Me.txtNExplot.Size = New System.Drawing.Size(36, 20)
        Me.txtNExplot.TabIndex = 30
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(7, 18)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(124, 18)
        Me.Label14.TabIndex = 29
        Me.Label14.Text = "Explotación"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIDReg
        '
        Me.txtIDReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIDReg.Location = New System.Drawing.Point(137, 40)
        Me.txtIDReg.Margin = New System.Windows.Forms.Padding(2)
        Me.txtIDReg.Name = "txtIDReg"
        Me.txtIDReg.ReadOnly = True
        Me.txtIDReg.Size = New System.Drawing.Size(126, 20)
        Me.txtIDReg.TabIndex = 32
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Arial", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Label15.Location = New System.Drawing.Point(8, 42)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(123, 18)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Patrón de riego"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQls
        '
        Me.txtQls.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQls.Location = New System.Drawing.Point(137, 88)
        Me.txtQls.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQls.Name = "txtQls"
        Me.txtQls.ReadOnly = True
        Me.txtQls.Size = New System.Drawing.Size(60, 20)
        Me.txtQls.TabIndex = 34
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(8, 88)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(102, 20)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Caudal (l/s)"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQm3h
        '
        Me.txtQm3h.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQm3h.Location = New System.Drawing.Point(204, 88)
        Me.txtQm3h.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQm3h.Name = "txtQm3h"
        Me.txtQm3h.ReadOnly = True
        Me.txtQm3h.Size = New System.Drawing.Size(59, 20)
        Me.txtQm3h.TabIndex = 35
        '
        'txtDN
        '
        Me.txtDN.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDN.Location = New System.Drawing.Point(472, 206)
        Me.txtDN.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDN.Name = "txtDN"
        Me.txtDN.ReadOnly = True
        Me.txtDN.Size = New System.Drawing.Size(46, 20)
        Me.txtDN.TabIndex = 38
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(224, 206)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(242, 20)
        Me.Label18.TabIndex = 37
        Me.Label18.Text = "DN Toma"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtQMin
        '
        Me.txtQMin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQMin.Location = New System.Drawing.Point(420, 230)
        Me.txtQMin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQMin.Name = "txtQMin"
        Me.txtQMin.ReadOnly = True
        Me.txtQMin.Size = New System.Drawing.Size(46, 20)
        Me.txtQMin.TabIndex = 39
        '
        'txtQMax
        '
        Me.txtQMax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQMax.Location = New System.Drawing.Point(472, 230)
        Me.txtQMax.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQMax.Name = "txtQMax"
        Me.txtQMax.ReadOnly = True
        Me.txtQMax.Size = New System.Drawing.Size(46, 20)
        Me.txtQMax.TabIndex = 40
        '
        'txtANetaM
        '
        Me.txtANetaM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtANetaM.Location = New System.Drawing.Point(204, 64)
        Me.txtANetaM.Margin = New System.Windows.Forms.Padding(2)
        Me.txtANetaM.Name = "txtANetaM"
        Me.txtANetaM.ReadOnly = True
        Me.txtANetaM.Size = New System.Drawing.Size(59, 20)
        Me.txtANetaM.TabIndex = 43
        '
        'txtANeta
        '
        Me.txtANeta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtANeta.Location = New System.Drawing.Point(137, 64)
        Me.txtANeta.Margin = New System.Windows.Forms.Padding(2)
        Me.txtANeta.Name = "txtANeta"
        Me.txtANeta.ReadOnly = True
        Me.txtANeta.Size = New System.Drawing.Size(60, 20)
        Me.txtANeta.TabIndex = 42
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(7, 65)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(124, 18)
        Me.Label19.TabIndex = 41
        Me.Label19.Text = "Area Neta (m2)"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkForceP)
        Me.GroupBox4.Controls.Add(Me.Label25)
        Me.GroupBox4.Controls.Add(Me.chkForceQ)
        Me.GroupBox4.Controls.Add(Me.txtP)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Controls.Add(Me.txtQls)
        Me.GroupBox4.Controls.Add(Me.txtAgrup)
        Me.GroupBox4.Controls.Add(Me.txtQm3h)
        Me.GroupBox4.Controls.Add(Me.txtNExplot)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.txtIDReg)
        Me.GroupBox4.Controls.Add(Me.txtANetaM)
        Me.GroupBox4.Controls.Add(Me.txtANeta)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 6)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox4.Size = New System.Drawing.Size(269, 140)
        Me.GroupBox4.TabIndex = 45
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Datos Explotación"
        '
        'chkForceP
        '
        Me.chkForceP.AutoSize = True
        Me.chkForceP.Location = New System.Drawing.Point(211, 116)
        Me.chkForceP.Name = "chkForceP"
        Me.chkForceP.Size = New System.Drawing.Size(15, 14)
        Me.chkForceP.TabIndex = 70
        Me.chkForceP.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(8, 112)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(195, 20)
        Me.Label25.TabIndex = 44
        Me.Label25.Text = "Probabilidad Apertura"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkForceQ
        '
        Me.chkForceQ.AutoSize = True
        Me.chkForceQ.Location = New System.Drawing.Point(117, 92)
        Me.chkForceQ.Name = "chkForceQ"
        Me.chkForceQ.Size = New System.Drawing.Size(15, 14)
        Me.chkForceQ.TabIndex = 69
        Me.chkForceQ.UseVisualStyleBackColor = True
        '
        'txtP
        '
        Me.txtP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtP.Location = New System.Drawing.Point(231, 112)
        Me.txtP.Margin = New System.Windows.Forms.Padding(2)
        Me.txtP.Name = "txtP"
        Me.txtP.ReadOnly = True
        Me.txtP.Size = New System.Drawing.Size(32, 20)
        Me.txtP.TabIndex = 45
        '
        'txtZ
        '
        Me.txtZ.BackColor = System.Drawing.Color.White
        Me.txtZ.Location = New System.Drawing.Point(170, 43)
        Me.txtZ.Margin = New System.Windows.Forms.Padding(2)
        Me.txtZ.Name = "txtZ"
        Me.txtZ.Size = New System.Drawing.Size(79, 20)
        Me.txtZ.TabIndex = 54
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(149, 46)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(17, 14)
        Me.Label24.TabIndex = 55
        Me.Label24.Text = "Z:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtTurno
        '
        Me.txtTurno.BackColor = System.Drawing.Color.White
        Me.txtTurno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtTurno.Location = New System.Drawing.Point(527, 7)
        Me.txtTurno.Margin = New System.Windows.Forms.Padding(2)
        Me.txtTurno.Name = "txtTurno"
        Me.txtTurno.Size = New System.Drawing.Size(24, 20)
        Me.txtTurno.TabIndex = 49
        '
        'lblTurno
        '
        Me.lblTurno.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTurno.Location = New System.Drawing.Point(418, 9)
        Me.lblTurno.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTurno.Name = "lblTurno"
        Me.lblTurno.Size = New System.Drawing.Size(105, 19)
        Me.lblTurno.TabIndex = 50
        Me.lblTurno.Text = "Turno/Sector:"
        Me.lblTurno.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cbxToma
        '
        Me.cbxToma.BackColor = System.Drawing.SystemColors.Info
        Me.cbxToma.FormattingEnabled = True
        Me.cbxToma.Location = New System.Drawing.Point(12, 7)
        Me.cbxToma.Name = "cbxToma"
        Me.cbxToma.Size = New System.Drawing.Size(97, 22)
        Me.cbxToma.TabIndex = 57
        '
        'txtLabel
        '
        Me.txtLabel.BackColor = System.Drawing.Color.White
        Me.txtLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtLabel.Location = New System.Drawing.Point(158, 8)
        Me.txtLabel.Margin = New System.Windows.Forms.Padding(2)
        Me.txtLabel.Name = "txtLabel"
        Me.txtLabel.Size = New System.Drawing.Size(152, 20)
        Me.txtLabel.TabIndex = 48
        '
        'chkCenterMap
        '
        Me.chkCenterMap.AutoSize = True
        Me.chkCenterMap.Location = New System.Drawing.Point(12, 394)
        Me.chkCenterMap.Name = "chkCenterMap"
        Me.chkCenterMap.Size = New System.Drawing.Size(143, 18)
        Me.chkCenterMap.TabIndex = 58
        Me.chkCenterMap.Text = "Centrar mapa en la toma"
        Me.chkCenterMap.UseVisualStyleBackColor = True
        '
        'lblRed
        '
        Me.lblRed.AutoSize = True
        Me.lblRed.Location = New System.Drawing.Point(5, 62)
        Me.lblRed.Name = "lblRed"
        Me.lblRed.Size = New System.Drawing.Size(27, 14)
        Me.lblRed.TabIndex = 53
        Me.lblRed.Text = "RED"
        Me.lblRed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblRed.Visible = False
        '
        'txtEN_Status
        '
        Me.txtEN_Status.Location = New System.Drawing.Point(119, 17)
        Me.txtEN_Status.Name = "txtEN_Status"
        Me.txtEN_Status.Size = New System.Drawing.Size(23, 20)
        Me.txtEN_Status.TabIndex = 53
        Me.txtEN_Status.Text = "0.5"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(148, 17)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(365, 20)
        Me.Label23.TabIndex = 52
        Me.Label23.Text = "[EN_STATUS] (0=Closed; 1=Open; -1 Allways Closed; -2 Allways Open)"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtdPMin
        '
        Me.txtdPMin.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtdPMin.Location = New System.Drawing.Point(183, 133)
        Me.txtdPMin.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdPMin.Name = "txtdPMin"
        Me.txtdPMin.ReadOnly = True
        Me.txtdPMin.Size = New System.Drawing.Size(46, 20)
        Me.txtdPMin.TabIndex = 48
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(249, 63)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(217, 19)
        Me.Label20.TabIndex = 45
        Me.Label20.Text = "dz Terciaria"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(230, 233)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(184, 17)
        Me.Label13.TabIndex = 44
        Me.Label13.Text = "QMin-Max (m3/h)"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkUpdatePminToPminAuto)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.txtPminAuto)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.cmdBuscaPtZ)
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.txtJL)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtdZ)
        Me.GroupBox1.Controls.Add(Me.txtPDin)
        Me.GroupBox1.Controls.Add(Me.txtH)
        Me.GroupBox1.Controls.Add(Me.txtPest)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Location = New System.Drawing.Point(285, 82)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(257, 177)
        Me.GroupBox1.TabIndex = 49
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Presiones diseño"
        '
        'chkUpdatePminToPminAuto
        '
        Me.chkUpdatePminToPminAuto.AutoSize = True
        Me.chkUpdatePminToPminAuto.Location = New System.Drawing.Point(149, 151)
        Me.chkUpdatePminToPminAuto.Name = "chkUpdatePminToPminAuto"
        Me.chkUpdatePminToPminAuto.Size = New System.Drawing.Size(100, 18)
        Me.chkUpdatePminToPminAuto.TabIndex = 51
        Me.chkUpdatePminToPminAuto.Text = "Actualizar PMin"
        Me.chkUpdatePminToPminAuto.UseVisualStyleBackColor = True
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(11, 118)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(205, 18)
        Me.Label22.TabIndex = 47
        Me.Label22.Text = "Buscar Punto Crítico (Punto_Z)"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkUsarQClem)
        Me.GroupBox5.Controls.Add(Me.Button1)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.txtImport)
        Me.GroupBox5.Controls.Add(Me.lblRed)
        Me.GroupBox5.Controls.Add(Me.txtImportHa)
        Me.GroupBox5.Enabled = False
        Me.GroupBox5.Location = New System.Drawing.Point(30, 224)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(258, 80)
        Me.GroupBox5.TabIndex = 58
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Valoración Económica"
        Me.GroupBox5.Visible = False
        '
        'chkUsarQClem
        '
        Me.chkUsarQClem.AutoSize = True
        Me.chkUsarQClem.Location = New System.Drawing.Point(13, 44)
        Me.chkUsarQClem.Name = "chkUsarQClem"
        Me.chkUsarQClem.Size = New System.Drawing.Size(82, 18)
        Me.chkUsarQClem.TabIndex = 57
        Me.chkUsarQClem.Text = "Usar Qclem"
        Me.chkUsarQClem.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(163, 45)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(87, 26)
        Me.Button1.TabIndex = 51
        Me.Button1.Text = "Valorar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(10, 21)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(47, 14)
        Me.Label21.TabIndex = 56
        Me.Label21.Text = "Coste € "
        '
        'txtImport
        '
        Me.txtImport.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtImport.Location = New System.Drawing.Point(63, 18)
        Me.txtImport.Margin = New System.Windows.Forms.Padding(2)
        Me.txtImport.Name = "txtImport"
        Me.txtImport.ReadOnly = True
        Me.txtImport.Size = New System.Drawing.Size(92, 20)
        Me.txtImport.TabIndex = 54
        '
        'txtImportHa
        '
        Me.txtImportHa.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtImportHa.Location = New System.Drawing.Point(159, 18)
        Me.txtImportHa.Margin = New System.Windows.Forms.Padding(2)
        Me.txtImportHa.Name = "txtImportHa"
        Me.txtImportHa.ReadOnly = True
        Me.txtImportHa.Size = New System.Drawing.Size(92, 20)
        Me.txtImportHa.TabIndex = 55
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(8, 35)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(579, 348)
        Me.TabControl1.TabIndex = 62
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.TabControl2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(571, 321)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Diseño"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage3)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(8, 6)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(557, 292)
        Me.TabControl2.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox3)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Controls.Add(Me.GroupBox4)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(549, 265)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "Red"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.cmdMove)
        Me.GroupBox3.Controls.Add(Me.txtZ)
        Me.GroupBox3.Controls.Add(Me.Label32)
        Me.GroupBox3.Controls.Add(Me.Label31)
        Me.GroupBox3.Controls.Add(Me.Label24)
        Me.GroupBox3.Controls.Add(Me.txtY)
        Me.GroupBox3.Controls.Add(Me.txtX)
        Me.GroupBox3.Location = New System.Drawing.Point(285, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(257, 70)
        Me.GroupBox3.TabIndex = 50
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Coordenadas"
        '
        'cmdMove
        '
        Me.cmdMove.Location = New System.Drawing.Point(170, 11)
        Me.cmdMove.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmdMove.Name = "cmdMove"
        Me.cmdMove.Size = New System.Drawing.Size(79, 26)
        Me.cmdMove.TabIndex = 51
        Me.cmdMove.Text = "Mover Toma"
        Me.cmdMove.UseVisualStyleBackColor = True
        Me.cmdMove.Visible = False
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(11, 46)
        Me.Label32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(17, 14)
        Me.Label32.TabIndex = 65
        Me.Label32.Text = "Y:"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(11, 22)
        Me.Label31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(17, 14)
        Me.Label31.TabIndex = 52
        Me.Label31.Text = "X:"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtY
        '
        Me.txtY.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtY.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtY.Location = New System.Drawing.Point(31, 43)
        Me.txtY.Margin = New System.Windows.Forms.Padding(2)
        Me.txtY.Name = "txtY"
        Me.txtY.ReadOnly = True
        Me.txtY.Size = New System.Drawing.Size(79, 20)
        Me.txtY.TabIndex = 56
        '
        'txtX
        '
        Me.txtX.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtX.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtX.Location = New System.Drawing.Point(31, 19)
        Me.txtX.Margin = New System.Windows.Forms.Padding(2)
        Me.txtX.Name = "txtX"
        Me.txtX.ReadOnly = True
        Me.txtX.Size = New System.Drawing.Size(79, 20)
        Me.txtX.TabIndex = 52
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.txtQnLimitM3H)
        Me.TabPage4.Controls.Add(Me.txtQnLimitLS)
        Me.TabPage4.Controls.Add(Me.Label34)
        Me.TabPage4.Controls.Add(Me.Label30)
        Me.TabPage4.Controls.Add(Me.txtPEstHid)
        Me.TabPage4.Controls.Add(Me.txtPServeiToma)
        Me.TabPage4.Controls.Add(Me.Label29)
        Me.TabPage4.Controls.Add(Me.txtdpMax)
        Me.TabPage4.Controls.Add(Me.Label28)
        Me.TabPage4.Controls.Add(Me.txtPReqTomaPar)
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Controls.Add(Me.txtDN)
        Me.TabPage4.Controls.Add(Me.Label27)
        Me.TabPage4.Controls.Add(Me.txtdPMin)
        Me.TabPage4.Controls.Add(Me.txtdHTerc)
        Me.TabPage4.Controls.Add(Me.txtdZTerc)
        Me.TabPage4.Controls.Add(Me.txtQMin)
        Me.TabPage4.Controls.Add(Me.Label20)
        Me.TabPage4.Controls.Add(Me.Label6)
        Me.TabPage4.Controls.Add(Me.Label17)
        Me.TabPage4.Controls.Add(Me.txtPDInHid)
        Me.TabPage4.Controls.Add(Me.txtQMax)
        Me.TabPage4.Controls.Add(Me.txtPTarat)
        Me.TabPage4.Controls.Add(Me.Label26)
        Me.TabPage4.Controls.Add(Me.Label13)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(549, 265)
        Me.TabPage4.TabIndex = 1
        Me.TabPage4.Text = "Válvula Hidráulica"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'txtQnLimitM3H
        '
        Me.txtQnLimitM3H.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQnLimitM3H.Location = New System.Drawing.Point(472, 181)
        Me.txtQnLimitM3H.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQnLimitM3H.Name = "txtQnLimitM3H"
        Me.txtQnLimitM3H.ReadOnly = True
        Me.txtQnLimitM3H.Size = New System.Drawing.Size(46, 20)
        Me.txtQnLimitM3H.TabIndex = 67
        '
        'txtQnLimitLS
        '
        Me.txtQnLimitLS.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtQnLimitLS.Location = New System.Drawing.Point(420, 181)
        Me.txtQnLimitLS.Margin = New System.Windows.Forms.Padding(2)
        Me.txtQnLimitLS.Name = "txtQnLimitLS"
        Me.txtQnLimitLS.ReadOnly = True
        Me.txtQnLimitLS.Size = New System.Drawing.Size(46, 20)
        Me.txtQnLimitLS.TabIndex = 66
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(38, 182)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(376, 19)
        Me.Label34.TabIndex = 65
        Me.Label34.Text = "Caudal limitado a la pluviometria del sistema de riego (l/s) (m3/h) "
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(18, 38)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(159, 19)
        Me.Label30.TabIndex = 63
        Me.Label30.Text = "Presión Estatica Hidrante"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPEstHid
        '
        Me.txtPEstHid.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPEstHid.Location = New System.Drawing.Point(183, 37)
        Me.txtPEstHid.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPEstHid.Name = "txtPEstHid"
        Me.txtPEstHid.ReadOnly = True
        Me.txtPEstHid.Size = New System.Drawing.Size(46, 20)
        Me.txtPEstHid.TabIndex = 64
        '
        'txtPServeiToma
        '
        Me.txtPServeiToma.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPServeiToma.Location = New System.Drawing.Point(472, 110)
        Me.txtPServeiToma.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPServeiToma.Name = "txtPServeiToma"
        Me.txtPServeiToma.ReadOnly = True
        Me.txtPServeiToma.Size = New System.Drawing.Size(46, 20)
        Me.txtPServeiToma.TabIndex = 62
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(249, 111)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(217, 19)
        Me.Label29.TabIndex = 61
        Me.Label29.Text = "Presion Servicio Toma Parcelaria"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtdpMax
        '
        Me.txtdpMax.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtdpMax.Location = New System.Drawing.Point(183, 109)
        Me.txtdpMax.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdpMax.Name = "txtdpMax"
        Me.txtdpMax.ReadOnly = True
        Me.txtdpMax.Size = New System.Drawing.Size(46, 20)
        Me.txtdpMax.TabIndex = 59
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(35, 111)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(142, 19)
        Me.Label28.TabIndex = 60
        Me.Label28.Text = "Regulación VHV( Máx)"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPReqTomaPar
        '
        Me.txtPReqTomaPar.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPReqTomaPar.Location = New System.Drawing.Point(472, 86)
        Me.txtPReqTomaPar.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPReqTomaPar.Name = "txtPReqTomaPar"
        Me.txtPReqTomaPar.ReadOnly = True
        Me.txtPReqTomaPar.Size = New System.Drawing.Size(46, 20)
        Me.txtPReqTomaPar.TabIndex = 58
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(35, 62)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(142, 19)
        Me.Label1.TabIndex = 49
        Me.Label1.Text = "Presión Dinamica Hidrante"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(249, 87)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(217, 19)
        Me.Label27.TabIndex = 57
        Me.Label27.Text = "Presion Requerida Toma Parcelaria"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtdHTerc
        '
        Me.txtdHTerc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtdHTerc.Location = New System.Drawing.Point(472, 38)
        Me.txtdHTerc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdHTerc.Name = "txtdHTerc"
        Me.txtdHTerc.ReadOnly = True
        Me.txtdHTerc.Size = New System.Drawing.Size(46, 20)
        Me.txtdHTerc.TabIndex = 54
        '
        'txtdZTerc
        '
        Me.txtdZTerc.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtdZTerc.Location = New System.Drawing.Point(472, 62)
        Me.txtdZTerc.Margin = New System.Windows.Forms.Padding(2)
        Me.txtdZTerc.Name = "txtdZTerc"
        Me.txtdZTerc.ReadOnly = True
        Me.txtdZTerc.Size = New System.Drawing.Size(46, 20)
        Me.txtdZTerc.TabIndex = 56
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(35, 86)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(142, 19)
        Me.Label6.TabIndex = 50
        Me.Label6.Text = "Presion Tarado VHV"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(252, 39)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(214, 20)
        Me.Label17.TabIndex = 51
        Me.Label17.Text = "dh Terciaria"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPDInHid
        '
        Me.txtPDInHid.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPDInHid.Location = New System.Drawing.Point(183, 61)
        Me.txtPDInHid.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPDInHid.Name = "txtPDInHid"
        Me.txtPDInHid.ReadOnly = True
        Me.txtPDInHid.Size = New System.Drawing.Size(46, 20)
        Me.txtPDInHid.TabIndex = 52
        '
        'txtPTarat
        '
        Me.txtPTarat.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPTarat.Location = New System.Drawing.Point(183, 85)
        Me.txtPTarat.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPTarat.Name = "txtPTarat"
        Me.txtPTarat.ReadOnly = True
        Me.txtPTarat.Size = New System.Drawing.Size(46, 20)
        Me.txtPTarat.TabIndex = 53
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(35, 134)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(142, 19)
        Me.Label26.TabIndex = 55
        Me.Label26.Text = "Regulación VHV( Min)"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.RadioButton3)
        Me.TabPage2.Controls.Add(Me.RadioButton2)
        Me.TabPage2.Controls.Add(Me.RadioButton1)
        Me.TabPage2.Controls.Add(Me.txtExcess)
        Me.TabPage2.Controls.Add(Me.Label33)
        Me.TabPage2.Controls.Add(Me.txtIter)
        Me.TabPage2.Controls.Add(Me.txtSerie)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.chkUpdatePressure)
        Me.TabPage2.Controls.Add(Me.lblPRES)
        Me.TabPage2.Controls.Add(Me.txtPRES)
        Me.TabPage2.Controls.Add(Me.txtDEM)
        Me.TabPage2.Controls.Add(Me.lblDemand)
        Me.TabPage2.Controls.Add(Me.txtDEF)
        Me.TabPage2.Controls.Add(Me.lblDEF)
        Me.TabPage2.Controls.Add(Me.cmdUpdatePressure)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.txtEN_Status)
        Me.TabPage2.Controls.Add(Me.GroupBox5)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(571, 321)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Analisis"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(21, 64)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(358, 18)
        Me.RadioButton3.TabIndex = 76
        Me.RadioButton3.Text = "[EN_STATUS] = -1 => Siempre Cerrada en el Simulador de Escenarios"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(21, 40)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(353, 18)
        Me.RadioButton2.TabIndex = 75
        Me.RadioButton2.Text = "[EN_STATUS] = -2 => Siempre Abierta en el Simulador de Escenarios"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(21, 16)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(92, 18)
        Me.RadioButton1.TabIndex = 74
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "[EN_STATUS] "
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'txtExcess
        '
        Me.txtExcess.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtExcess.Location = New System.Drawing.Point(242, 190)
        Me.txtExcess.Margin = New System.Windows.Forms.Padding(2)
        Me.txtExcess.Name = "txtExcess"
        Me.txtExcess.ReadOnly = True
        Me.txtExcess.Size = New System.Drawing.Size(46, 20)
        Me.txtExcess.TabIndex = 73
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(93, 193)
        Me.Label33.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(145, 17)
        Me.Label33.TabIndex = 72
        Me.Label33.Text = "Exceso (m)"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtIter
        '
        Me.txtIter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtIter.Location = New System.Drawing.Point(242, 94)
        Me.txtIter.Margin = New System.Windows.Forms.Padding(2)
        Me.txtIter.Name = "txtIter"
        Me.txtIter.ReadOnly = True
        Me.txtIter.Size = New System.Drawing.Size(46, 20)
        Me.txtIter.TabIndex = 71
        '
        'txtSerie
        '
        Me.txtSerie.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSerie.Location = New System.Drawing.Point(191, 94)
        Me.txtSerie.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.ReadOnly = True
        Me.txtSerie.Size = New System.Drawing.Size(46, 20)
        Me.txtSerie.TabIndex = 70
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(50, 97)
        Me.Label7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(137, 17)
        Me.Label7.TabIndex = 69
        Me.Label7.Text = "Escenario"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'chkUpdatePressure
        '
        Me.chkUpdatePressure.AutoSize = True
        Me.chkUpdatePressure.Location = New System.Drawing.Point(387, 275)
        Me.chkUpdatePressure.Name = "chkUpdatePressure"
        Me.chkUpdatePressure.Size = New System.Drawing.Size(126, 18)
        Me.chkUpdatePressure.TabIndex = 68
        Me.chkUpdatePressure.Text = "Actualizar Presiones"
        Me.chkUpdatePressure.UseVisualStyleBackColor = True
        Me.chkUpdatePressure.Visible = False
        '
        'lblPRES
        '
        Me.lblPRES.Location = New System.Drawing.Point(91, 145)
        Me.lblPRES.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblPRES.Name = "lblPRES"
        Me.lblPRES.Size = New System.Drawing.Size(147, 17)
        Me.lblPRES.TabIndex = 67
        Me.lblPRES.Text = "Presion (m)"
        Me.lblPRES.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPRES
        '
        Me.txtPRES.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtPRES.Location = New System.Drawing.Point(242, 142)
        Me.txtPRES.Margin = New System.Windows.Forms.Padding(2)
        Me.txtPRES.Name = "txtPRES"
        Me.txtPRES.ReadOnly = True
        Me.txtPRES.Size = New System.Drawing.Size(46, 20)
        Me.txtPRES.TabIndex = 65
        '
        'txtDEM
        '
        Me.txtDEM.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDEM.Location = New System.Drawing.Point(242, 118)
        Me.txtDEM.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDEM.Name = "txtDEM"
        Me.txtDEM.ReadOnly = True
        Me.txtDEM.Size = New System.Drawing.Size(46, 20)
        Me.txtDEM.TabIndex = 66
        '
        'lblDemand
        '
        Me.lblDemand.Location = New System.Drawing.Point(93, 121)
        Me.lblDemand.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDemand.Name = "lblDemand"
        Me.lblDemand.Size = New System.Drawing.Size(145, 17)
        Me.lblDemand.TabIndex = 64
        Me.lblDemand.Text = "Demanda (l/s)"
        Me.lblDemand.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtDEF
        '
        Me.txtDEF.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtDEF.Location = New System.Drawing.Point(242, 166)
        Me.txtDEF.Margin = New System.Windows.Forms.Padding(2)
        Me.txtDEF.Name = "txtDEF"
        Me.txtDEF.ReadOnly = True
        Me.txtDEF.Size = New System.Drawing.Size(46, 20)
        Me.txtDEF.TabIndex = 62
        '
        'lblDEF
        '
        Me.lblDEF.Location = New System.Drawing.Point(93, 169)
        Me.lblDEF.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDEF.Name = "lblDEF"
        Me.lblDEF.Size = New System.Drawing.Size(145, 17)
        Me.lblDEF.TabIndex = 60
        Me.lblDEF.Text = "Deficit (m)"
        Me.lblDEF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdUpdatePressure
        '
        Me.cmdUpdatePressure.Location = New System.Drawing.Point(407, 40)
        Me.cmdUpdatePressure.Name = "cmdUpdatePressure"
        Me.cmdUpdatePressure.Size = New System.Drawing.Size(146, 26)
        Me.cmdUpdatePressure.TabIndex = 59
        Me.cmdUpdatePressure.Text = "Recalcular Presiones"
        Me.cmdUpdatePressure.UseVisualStyleBackColor = True
        '
        'lblLabel
        '
        Me.lblLabel.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel.Location = New System.Drawing.Point(111, 10)
        Me.lblLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabel.Name = "lblLabel"
        Me.lblLabel.Size = New System.Drawing.Size(43, 17)
        Me.lblLabel.TabIndex = 63
        Me.lblLabel.Text = "Label:"
        Me.lblLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lnkRecuperarseleccion
        '
        Me.lnkRecuperarseleccion.AutoSize = True
        Me.lnkRecuperarseleccion.Location = New System.Drawing.Point(216, 395)
        Me.lnkRecuperarseleccion.Name = "lnkRecuperarseleccion"
        Me.lnkRecuperarseleccion.Size = New System.Drawing.Size(108, 14)
        Me.lnkRecuperarseleccion.TabIndex = 64
        Me.lnkRecuperarseleccion.TabStop = True
        Me.lnkRecuperarseleccion.Text = "Recuperar Selección"
        Me.lnkRecuperarseleccion.Visible = False
        '
        'txtSector
        '
        Me.txtSector.BackColor = System.Drawing.Color.White
        Me.txtSector.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtSector.Location = New System.Drawing.Point(553, 7)
        Me.txtSector.Margin = New System.Windows.Forms.Padding(2)
        Me.txtSector.Name = "txtSector"
        Me.txtSector.Size = New System.Drawing.Size(24, 20)
        Me.txtSector.TabIndex = 65
        '
        'frmSetPmin
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(591, 421)
        Me.Controls.Add(Me.txtSector)
        Me.Controls.Add(Me.lnkRecuperarseleccion)
        Me.Controls.Add(Me.lblLabel)
        Me.Controls.Add(Me.txtTurno)
        Me.Controls.Add(Me.txtLabel)
        Me.Controls.Add(Me.cbxToma)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.txtPmin)
        Me.Controls.Add(Me.lblTurno)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.lblPmin)
        Me.Controls.Add(Me.chkCenterMap)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmSetPmin"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Información Toma"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtPminAuto As System.Windows.Forms.TextBox
    Friend WithEvents txtPest As System.Windows.Forms.TextBox
    Friend WithEvents txtPDin As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblPmin As System.Windows.Forms.Label
    Friend WithEvents txtPmin As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCrearRasterPresiones As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmdBuscaPtZ As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtH As System.Windows.Forms.TextBox
    Friend WithEvents txtdZ As System.Windows.Forms.TextBox
    Friend WithEvents txtJL As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents chkFusionar As System.Windows.Forms.CheckBox
    Friend WithEvents optPmin As System.Windows.Forms.RadioButton
    Friend WithEvents optDin As System.Windows.Forms.RadioButton
    Friend WithEvents txtAgrup As System.Windows.Forms.TextBox
    Friend WithEvents txtNExplot As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtIDReg As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtQls As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtQm3h As System.Windows.Forms.TextBox
    Friend WithEvents txtDN As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtQMin As System.Windows.Forms.TextBox
    Friend WithEvents txtQMax As System.Windows.Forms.TextBox
    Friend WithEvents txtANetaM As System.Windows.Forms.TextBox
    Friend WithEvents txtANeta As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents chkForceP As System.Windows.Forms.CheckBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents chkForceQ As System.Windows.Forms.CheckBox
    Friend WithEvents txtP As System.Windows.Forms.TextBox
    Friend WithEvents txtZ As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtTurno As System.Windows.Forms.TextBox
    Friend WithEvents lblTurno As System.Windows.Forms.Label
    Friend WithEvents cbxToma As System.Windows.Forms.ComboBox
    Friend WithEvents txtLabel As System.Windows.Forms.TextBox
    Friend WithEvents chkCenterMap As System.Windows.Forms.CheckBox
    Friend WithEvents lblRed As System.Windows.Forms.Label
    Friend WithEvents txtEN_Status As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtdPMin As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUpdatePminToPminAuto As System.Windows.Forms.CheckBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents chkUsarQClem As System.Windows.Forms.CheckBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtImport As System.Windows.Forms.TextBox
    Friend WithEvents txtImportHa As System.Windows.Forms.TextBox
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdMove As System.Windows.Forms.Button
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents txtQnLimitM3H As System.Windows.Forms.TextBox
    Friend WithEvents txtQnLimitLS As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents txtPEstHid As System.Windows.Forms.TextBox
    Friend WithEvents txtPServeiToma As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtdpMax As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtPReqTomaPar As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtdHTerc As System.Windows.Forms.TextBox
    Friend WithEvents txtdZTerc As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtPDInHid As System.Windows.Forms.TextBox
    Friend WithEvents txtPTarat As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents txtExcess As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtIter As System.Windows.Forms.TextBox
    Friend WithEvents txtSerie As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents chkUpdatePressure As System.Windows.Forms.CheckBox
    Friend WithEvents lblPRES As System.Windows.Forms.Label
    Friend WithEvents txtPRES As System.Windows.Forms.TextBox
    Friend WithEvents txtDEM As System.Windows.Forms.TextBox
    Friend WithEvents lblDemand As System.Windows.Forms.Label
    Friend WithEvents txtDEF As System.Windows.Forms.TextBox
    Friend WithEvents lblDEF As System.Windows.Forms.Label
    Friend WithEvents cmdUpdatePressure As System.Windows.Forms.Button
    Friend WithEvents lblLabel As System.Windows.Forms.Label
    Friend WithEvents lnkRecuperarseleccion As System.Windows.Forms.LinkLabel
    Friend WithEvents txtSector As System.Windows.Forms.TextBox
End Class
