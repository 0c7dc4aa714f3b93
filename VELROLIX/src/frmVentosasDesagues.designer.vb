Partial Class frmVentosasDesagues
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVentosasDesagues))
        Me.lstRamales = New System.Windows.Forms.ListBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.txtDensidad = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtCoefSegur = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.optPEst = New System.Windows.Forms.RadioButton()
        Me.optPMax = New System.Windows.Forms.RadioButton()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtMargeP = New System.Windows.Forms.TextBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtdMinDesagues = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtRadioVentosa = New System.Windows.Forms.TextBox()
        Me.cmdUbicaVentosasDesagues = New System.Windows.Forms.Button()
        Me.cmdDimensionaVentosasDesagues = New System.Windows.Forms.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtDIntReduccionQ = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtFCaudal = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.txtAnguloVentosas = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.cmdEliminaMDT = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtMDT = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtZMin = New System.Windows.Forms.TextBox()
        Me.txtZmax = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdMDT = New System.Windows.Forms.Button()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.chkRepresentaPiezometricas = New System.Windows.Forms.CheckBox()
        Me.chkUbicaNodos = New System.Windows.Forms.CheckBox()
        Me.chkUbicaPE = New System.Windows.Forms.CheckBox()
        Me.chkTrazarTuberia = New System.Windows.Forms.CheckBox()
        Me.chkDimensionaVentDes = New System.Windows.Forms.CheckBox()
        Me.chkExportExcel = New System.Windows.Forms.CheckBox()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.chkAddElementos = New System.Windows.Forms.CheckBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.chkImportarExcel = New System.Windows.Forms.CheckBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.optUbicaVDSi = New System.Windows.Forms.RadioButton()
        Me.optUbicaVDNo = New System.Windows.Forms.RadioButton()
        Me.txtExcelPath = New System.Windows.Forms.TextBox()
        Me.cmdSelectXls = New System.Windows.Forms.Button()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optImportBase = New System.Windows.Forms.RadioButton()
        Me.optImportTop = New System.Windows.Forms.RadioButton()
        Me.chkImportEjeM = New System.Windows.Forms.CheckBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.optEncajaNO = New System.Windows.Forms.RadioButton()
        Me.optEncajaSI = New System.Windows.Forms.RadioButton()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtFactorEjeY = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtZAxisL = New System.Windows.Forms.TextBox()
        Me.txtPKPorHoja = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.chkSeparaHojas = New System.Windows.Forms.CheckBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.txtBoxTubH = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtBoxZH = New System.Windows.Forms.TextBox()
        Me.txtBoxBazeZanjaH = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.txtBoxPendienteH = New System.Windows.Forms.TextBox()
        Me.txtBoxRecobreH = New System.Windows.Forms.TextBox()
        Me.txtBoxAlturaEscavacion = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtBoxQH = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.txtdeltaPKBox = New System.Windows.Forms.TextBox()
        Me.txtdistanciaTitulosBarra = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtDistanciaGuitarraPerfil = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtSeparaV = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtSeparaH = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtYOrigenPerfil = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtXOrigenPerfil = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.cmdVerLyr = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstRamales
        '
        Me.lstRamales.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lstRamales.FormattingEnabled = True
        Me.lstRamales.ItemHeight = 14
        Me.lstRamales.Location = New System.Drawing.Point(6, 12)
        Me.lstRamales.Name = "lstRamales"
        Me.lstRamales.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstRamales.Size = New System.Drawing.Size(157, 410)
        Me.lstRamales.TabIndex = 0
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(173, 452)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(487, 21)
        Me.ProgressBar1.TabIndex = 14
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.GroupBox10)
        Me.TabPage3.Controls.Add(Me.GroupBox9)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(483, 411)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Elementos Perfil"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.txtDensidad)
        Me.GroupBox10.Controls.Add(Me.Label29)
        Me.GroupBox10.Controls.Add(Me.txtCoefSegur)
        Me.GroupBox10.Controls.Add(Me.Label28)
        Me.GroupBox10.Controls.Add(Me.optPEst)
        Me.GroupBox10.Controls.Add(Me.optPMax)
        Me.GroupBox10.Controls.Add(Me.Button3)
        Me.GroupBox10.Controls.Add(Me.Label27)
        Me.GroupBox10.Controls.Add(Me.txtMargeP)
        Me.GroupBox10.Location = New System.Drawing.Point(6, 265)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(470, 140)
        Me.GroupBox10.TabIndex = 24
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Macizos Verticales"
        '
        'txtDensidad
        '
        Me.txtDensidad.Location = New System.Drawing.Point(11, 108)
        Me.txtDensidad.Name = "txtDensidad"
        Me.txtDensidad.Size = New System.Drawing.Size(29, 20)
        Me.txtDensidad.TabIndex = 29
        Me.txtDensidad.Text = "2,3"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(46, 111)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(137, 14)
        Me.Label29.TabIndex = 30
        Me.Label29.Text = "Densidad Hormigón (tn/m3)"
        '
        'txtCoefSegur
        '
        Me.txtCoefSegur.Location = New System.Drawing.Point(11, 82)
        Me.txtCoefSegur.Name = "txtCoefSegur"
        Me.txtCoefSegur.Size = New System.Drawing.Size(29, 20)
        Me.txtCoefSegur.TabIndex = 27
        Me.txtCoefSegur.Text = "1,5"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(46, 85)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(128, 14)
        Me.Label28.TabIndex = 28
        Me.Label28.Text = "Coeficiente de Seguridad"
        '
        'optPEst
        '
        Me.optPEst.AutoSize = True
        Me.optPEst.Checked = True
        Me.optPEst.Location = New System.Drawing.Point(9, 25)
        Me.optPEst.Name = "optPEst"
        Me.optPEst.Size = New System.Drawing.Size(120, 18)
        Me.optPEst.TabIndex = 25
        Me.optPEst.TabStop = True
        Me.optPEst.Text = "P = Presión Estática"
        Me.optPEst.UseVisualStyleBackColor = True
        '
        'optPMax
        '
        Me.optPMax.AutoSize = True
        Me.optPMax.Location = New System.Drawing.Point(135, 25)
        Me.optPMax.Name = "optPMax"
        Me.optPMax.Size = New System.Drawing.Size(183, 18)
        Me.optPMax.TabIndex = 26
        Me.optPMax.Text = "P = Presión Máxima de la Tuberia"
        Me.optPMax.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(311, 91)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(153, 31)
        Me.Button3.TabIndex = 24
        Me.Button3.Text = "Dimensionar Macizos V"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(46, 59)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(116, 14)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = "Margen de Presión (m)"
        '
        'txtMargeP
        '
        Me.txtMargeP.Location = New System.Drawing.Point(11, 56)
        Me.txtMargeP.Name = "txtMargeP"
        Me.txtMargeP.Size = New System.Drawing.Size(29, 20)
        Me.txtMargeP.TabIndex = 2
        Me.txtMargeP.Text = "40"
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Button2)
        Me.GroupBox9.Controls.Add(Me.Label6)
        Me.GroupBox9.Controls.Add(Me.txtdMinDesagues)
        Me.GroupBox9.Location = New System.Drawing.Point(6, 192)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(470, 67)
        Me.GroupBox9.TabIndex = 23
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Desagues"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(311, 25)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(153, 31)
        Me.Button2.TabIndex = 24
        Me.Button2.Text = "Dimensionar Desagues"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Enabled = False
        Me.Label6.Location = New System.Drawing.Point(51, 28)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(184, 14)
        Me.Label6.TabIndex = 8
        Me.Label6.Text = "Distancia mínima entre desagues (m)"
        Me.Label6.Visible = False
        '
        'txtdMinDesagues
        '
        Me.txtdMinDesagues.Enabled = False
        Me.txtdMinDesagues.Location = New System.Drawing.Point(9, 25)
        Me.txtdMinDesagues.Name = "txtdMinDesagues"
        Me.txtdMinDesagues.Size = New System.Drawing.Size(36, 20)
        Me.txtdMinDesagues.TabIndex = 7
        Me.txtdMinDesagues.Text = "-99"
        Me.txtdMinDesagues.Visible = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtRadioVentosa)
        Me.GroupBox2.Controls.Add(Me.cmdUbicaVentosasDesagues)
        Me.GroupBox2.Controls.Add(Me.cmdDimensionaVentosasDesagues)
        Me.GroupBox2.Controls.Add(Me.Label24)
        Me.GroupBox2.Controls.Add(Me.txtDIntReduccionQ)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Controls.Add(Me.txtFCaudal)
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.txtAnguloVentosas)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(470, 180)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ventosas"
        '
        'txtRadioVentosa
        '
        Me.txtRadioVentosa.Location = New System.Drawing.Point(9, 45)
        Me.txtRadioVentosa.Name = "txtRadioVentosa"
        Me.txtRadioVentosa.Size = New System.Drawing.Size(36, 20)
        Me.txtRadioVentosa.TabIndex = 13
        Me.txtRadioVentosa.Text = "-99"
        '
        'cmdUbicaVentosasDesagues
        '
        Me.cmdUbicaVentosasDesagues.Location = New System.Drawing.Point(9, 132)
        Me.cmdUbicaVentosasDesagues.Name = "cmdUbicaVentosasDesagues"
        Me.cmdUbicaVentosasDesagues.Size = New System.Drawing.Size(153, 31)
        Me.cmdUbicaVentosasDesagues.TabIndex = 22
        Me.cmdUbicaVentosasDesagues.Text = "Ubicar  Elementos"
        Me.cmdUbicaVentosasDesagues.UseVisualStyleBackColor = True
        Me.cmdUbicaVentosasDesagues.Visible = False
        '
        'cmdDimensionaVentosasDesagues
        '
        Me.cmdDimensionaVentosasDesagues.Location = New System.Drawing.Point(311, 132)
        Me.cmdDimensionaVentosasDesagues.Name = "cmdDimensionaVentosasDesagues"
        Me.cmdDimensionaVentosasDesagues.Size = New System.Drawing.Size(153, 31)
        Me.cmdDimensionaVentosasDesagues.TabIndex = 23
        Me.cmdDimensionaVentosasDesagues.Text = "Dimensionar Ventosas"
        Me.cmdDimensionaVentosasDesagues.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Enabled = False
        Me.Label24.Location = New System.Drawing.Point(51, 48)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(236, 14)
        Me.Label24.TabIndex = 14
        Me.Label24.Text = "Radio de busqueda de pendiente dominante (m)"
        '
        'txtDIntReduccionQ
        '
        Me.txtDIntReduccionQ.Location = New System.Drawing.Point(9, 71)
        Me.txtDIntReduccionQ.Name = "txtDIntReduccionQ"
        Me.txtDIntReduccionQ.Size = New System.Drawing.Size(36, 20)
        Me.txtDIntReduccionQ.TabIndex = 11
        Me.txtDIntReduccionQ.Text = "-99"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(51, 74)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(301, 14)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Diametro Tuberia (mm) con redución del caudal de aducción  "
        '
        'txtFCaudal
        '
        Me.txtFCaudal.Location = New System.Drawing.Point(9, 97)
        Me.txtFCaudal.Name = "txtFCaudal"
        Me.txtFCaudal.Size = New System.Drawing.Size(36, 20)
        Me.txtFCaudal.TabIndex = 9
        Me.txtFCaudal.Text = "-99"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(51, 100)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(208, 14)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "Factor reducción del Caudal de Aducción "
        '
        'txtAnguloVentosas
        '
        Me.txtAnguloVentosas.Location = New System.Drawing.Point(9, 19)
        Me.txtAnguloVentosas.Name = "txtAnguloVentosas"
        Me.txtAnguloVentosas.Size = New System.Drawing.Size(36, 20)
        Me.txtAnguloVentosas.TabIndex = 5
        Me.txtAnguloVentosas.Text = "-99"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(51, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(173, 14)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Cambio pendiente min. Ventosa (º)"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdEliminaMDT)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Controls.Add(Me.txtMDT)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Controls.Add(Me.cmdMDT)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(483, 411)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Encaje Tuberia"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmdEliminaMDT
        '
        Me.cmdEliminaMDT.Image = My.Resources.Resources.GenericDeleteBlack16
        Me.cmdEliminaMDT.Location = New System.Drawing.Point(447, 101)
        Me.cmdEliminaMDT.Name = "cmdEliminaMDT"
        Me.cmdEliminaMDT.Size = New System.Drawing.Size(26, 26)
        Me.cmdEliminaMDT.TabIndex = 57
        Me.cmdEliminaMDT.Text = " "
        Me.cmdEliminaMDT.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(9, 107)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(28, 14)
        Me.Label7.TabIndex = 56
        Me.Label7.Text = "MDT"
        '
        'txtMDT
        '
        Me.txtMDT.BackColor = System.Drawing.SystemColors.Info
        Me.txtMDT.Location = New System.Drawing.Point(43, 104)
        Me.txtMDT.Name = "txtMDT"
        Me.txtMDT.ReadOnly = True
        Me.txtMDT.Size = New System.Drawing.Size(366, 20)
        Me.txtMDT.TabIndex = 55
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtZMin)
        Me.GroupBox1.Controls.Add(Me.txtZmax)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(277, 78)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Encaje Tuberia"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(48, 22)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(119, 14)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Profundidad mínima (m)"
        '
        'txtZMin
        '
        Me.txtZMin.Location = New System.Drawing.Point(6, 19)
        Me.txtZMin.Name = "txtZMin"
        Me.txtZMin.Size = New System.Drawing.Size(36, 20)
        Me.txtZMin.TabIndex = 1
        Me.txtZMin.Text = "-99"
        '
        'txtZmax
        '
        Me.txtZmax.Location = New System.Drawing.Point(6, 45)
        Me.txtZmax.Name = "txtZmax"
        Me.txtZmax.Size = New System.Drawing.Size(36, 20)
        Me.txtZmax.TabIndex = 2
        Me.txtZmax.Text = "-99"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(48, 48)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(123, 14)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Profundidad máxima (m)"
        '
        'cmdMDT
        '
        Me.cmdMDT.Image = My.Resources.Resources.FolderWhite16
        Me.cmdMDT.Location = New System.Drawing.Point(415, 101)
        Me.cmdMDT.Name = "cmdMDT"
        Me.cmdMDT.Size = New System.Drawing.Size(26, 26)
        Me.cmdMDT.TabIndex = 54
        Me.cmdMDT.Text = " "
        Me.cmdMDT.UseVisualStyleBackColor = True
        '
        'TabPage7
        '
        Me.TabPage7.Controls.Add(Me.TabControl2)
        Me.TabPage7.Controls.Add(Me.cmdOK)
        Me.TabPage7.Controls.Add(Me.cmdVerLyr)
        Me.TabPage7.Location = New System.Drawing.Point(4, 23)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(483, 411)
        Me.TabPage7.TabIndex = 3
        Me.TabPage7.Text = "Dibujar Perfil"
        Me.TabPage7.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Controls.Add(Me.TabPage1)
        Me.TabControl2.Controls.Add(Me.TabPage4)
        Me.TabControl2.Location = New System.Drawing.Point(6, 6)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(473, 362)
        Me.TabControl2.TabIndex = 22
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox7)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(465, 335)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Configuración Perfil"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.chkRepresentaPiezometricas)
        Me.GroupBox8.Controls.Add(Me.chkUbicaNodos)
        Me.GroupBox8.Controls.Add(Me.chkUbicaPE)
        Me.GroupBox8.Controls.Add(Me.chkTrazarTuberia)
        Me.GroupBox8.Controls.Add(Me.chkDimensionaVentDes)
        Me.GroupBox8.Controls.Add(Me.chkExportExcel)
        Me.GroupBox8.Location = New System.Drawing.Point(14, 226)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(440, 103)
        Me.GroupBox8.TabIndex = 45
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Representar en el perfil"
        '
        'chkRepresentaPiezometricas
        '
        Me.chkRepresentaPiezometricas.AutoSize = True
        Me.chkRepresentaPiezometricas.Location = New System.Drawing.Point(6, 67)
        Me.chkRepresentaPiezometricas.Name = "chkRepresentaPiezometricas"
        Me.chkRepresentaPiezometricas.Size = New System.Drawing.Size(128, 18)
        Me.chkRepresentaPiezometricas.TabIndex = 21
        Me.chkRepresentaPiezometricas.Text = "Líneas Piezométricas"
        Me.chkRepresentaPiezometricas.UseVisualStyleBackColor = True
        '
        'chkUbicaNodos
        '
        Me.chkUbicaNodos.AutoSize = True
        Me.chkUbicaNodos.Location = New System.Drawing.Point(6, 43)
        Me.chkUbicaNodos.Name = "chkUbicaNodos"
        Me.chkUbicaNodos.Size = New System.Drawing.Size(111, 18)
        Me.chkUbicaNodos.TabIndex = 20
        Me.chkUbicaNodos.Text = "Nodos del modelo"
        Me.chkUbicaNodos.UseVisualStyleBackColor = True
        '
        'chkUbicaPE
        '
        Me.chkUbicaPE.AutoSize = True
        Me.chkUbicaPE.Location = New System.Drawing.Point(6, 19)
        Me.chkUbicaPE.Name = "chkUbicaPE"
        Me.chkUbicaPE.Size = New System.Drawing.Size(113, 18)
        Me.chkUbicaPE.TabIndex = 19
        Me.chkUbicaPE.Text = "Piezas Especiales"
        Me.chkUbicaPE.UseVisualStyleBackColor = True
        '
        'chkTrazarTuberia
        '
        Me.chkTrazarTuberia.AutoSize = True
        Me.chkTrazarTuberia.Location = New System.Drawing.Point(232, 67)
        Me.chkTrazarTuberia.Name = "chkTrazarTuberia"
        Me.chkTrazarTuberia.Size = New System.Drawing.Size(97, 18)
        Me.chkTrazarTuberia.TabIndex = 18
        Me.chkTrazarTuberia.Text = "Trazar Tuberia"
        Me.chkTrazarTuberia.UseVisualStyleBackColor = True
        Me.chkTrazarTuberia.Visible = False
        '
        'chkDimensionaVentDes
        '
        Me.chkDimensionaVentDes.AutoSize = True
        Me.chkDimensionaVentDes.Location = New System.Drawing.Point(232, 19)
        Me.chkDimensionaVentDes.Name = "chkDimensionaVentDes"
        Me.chkDimensionaVentDes.Size = New System.Drawing.Size(195, 18)
        Me.chkDimensionaVentDes.TabIndex = 40
        Me.chkDimensionaVentDes.Text = "Dimensionar Ventosas y Desagues"
        Me.chkDimensionaVentDes.UseVisualStyleBackColor = True
        Me.chkDimensionaVentDes.Visible = False
        '
        'chkExportExcel
        '
        Me.chkExportExcel.AutoSize = True
        Me.chkExportExcel.Location = New System.Drawing.Point(232, 43)
        Me.chkExportExcel.Name = "chkExportExcel"
        Me.chkExportExcel.Size = New System.Drawing.Size(96, 18)
        Me.chkExportExcel.TabIndex = 11
        Me.chkExportExcel.Text = "Exportar Excel"
        Me.chkExportExcel.UseVisualStyleBackColor = True
        Me.chkExportExcel.Visible = False
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.chkAddElementos)
        Me.GroupBox7.Controls.Add(Me.Label26)
        Me.GroupBox7.Controls.Add(Me.chkImportarExcel)
        Me.GroupBox7.Controls.Add(Me.Button1)
        Me.GroupBox7.Controls.Add(Me.optUbicaVDSi)
        Me.GroupBox7.Controls.Add(Me.optUbicaVDNo)
        Me.GroupBox7.Controls.Add(Me.txtExcelPath)
        Me.GroupBox7.Controls.Add(Me.cmdSelectXls)
        Me.GroupBox7.Location = New System.Drawing.Point(14, 110)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(440, 110)
        Me.GroupBox7.TabIndex = 44
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Reubicar Ventosas y Desagues"
        '
        'chkAddElementos
        '
        Me.chkAddElementos.AutoSize = True
        Me.chkAddElementos.Enabled = False
        Me.chkAddElementos.Location = New System.Drawing.Point(207, 48)
        Me.chkAddElementos.Name = "chkAddElementos"
        Me.chkAddElementos.Size = New System.Drawing.Size(166, 18)
        Me.chkAddElementos.TabIndex = 50
        Me.chkAddElementos.Text = "Añadir a elementos existente"
        Me.chkAddElementos.UseVisualStyleBackColor = True
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Red
        Me.Label26.Location = New System.Drawing.Point(46, 21)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(270, 14)
        Me.Label26.TabIndex = 46
        Me.Label26.Text = "Se borrarán las ventosas y desagues del Perfil!!"
        Me.Label26.Visible = False
        '
        'chkImportarExcel
        '
        Me.chkImportarExcel.AutoSize = True
        Me.chkImportarExcel.Enabled = False
        Me.chkImportarExcel.Location = New System.Drawing.Point(6, 48)
        Me.chkImportarExcel.Name = "chkImportarExcel"
        Me.chkImportarExcel.Size = New System.Drawing.Size(153, 18)
        Me.chkImportarExcel.TabIndex = 9
        Me.chkImportarExcel.Text = "Importar desde tabla Excel"
        Me.chkImportarExcel.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(407, 78)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(26, 26)
        Me.Button1.TabIndex = 48
        Me.Button1.Text = "?"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'optUbicaVDSi
        '
        Me.optUbicaVDSi.AutoSize = True
        Me.optUbicaVDSi.Location = New System.Drawing.Point(6, 19)
        Me.optUbicaVDSi.Name = "optUbicaVDSi"
        Me.optUbicaVDSi.Size = New System.Drawing.Size(34, 18)
        Me.optUbicaVDSi.TabIndex = 44
        Me.optUbicaVDSi.Text = "Sí"
        Me.optUbicaVDSi.UseVisualStyleBackColor = True
        '
        'optUbicaVDNo
        '
        Me.optUbicaVDNo.AutoSize = True
        Me.optUbicaVDNo.Checked = True
        Me.optUbicaVDNo.Location = New System.Drawing.Point(351, 17)
        Me.optUbicaVDNo.Name = "optUbicaVDNo"
        Me.optUbicaVDNo.Size = New System.Drawing.Size(38, 18)
        Me.optUbicaVDNo.TabIndex = 45
        Me.optUbicaVDNo.TabStop = True
        Me.optUbicaVDNo.Text = "No"
        Me.optUbicaVDNo.UseVisualStyleBackColor = True
        '
        'txtExcelPath
        '
        Me.txtExcelPath.Enabled = False
        Me.txtExcelPath.Location = New System.Drawing.Point(6, 82)
        Me.txtExcelPath.Name = "txtExcelPath"
        Me.txtExcelPath.Size = New System.Drawing.Size(367, 20)
        Me.txtExcelPath.TabIndex = 47
        '
        'cmdSelectXls
        '
        Me.cmdSelectXls.Enabled = False
        Me.cmdSelectXls.Image = CType(resources.GetObject("cmdSelectXls.Image"), System.Drawing.Image)
        Me.cmdSelectXls.Location = New System.Drawing.Point(379, 78)
        Me.cmdSelectXls.Name = "cmdSelectXls"
        Me.cmdSelectXls.Size = New System.Drawing.Size(26, 26)
        Me.cmdSelectXls.TabIndex = 47
        Me.cmdSelectXls.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Panel1)
        Me.GroupBox6.Controls.Add(Me.Label25)
        Me.GroupBox6.Controls.Add(Me.optEncajaNO)
        Me.GroupBox6.Controls.Add(Me.optEncajaSI)
        Me.GroupBox6.Location = New System.Drawing.Point(14, 12)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(440, 92)
        Me.GroupBox6.TabIndex = 41
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Encajar Tuberia"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.optImportBase)
        Me.Panel1.Controls.Add(Me.optImportTop)
        Me.Panel1.Controls.Add(Me.chkImportEjeM)
        Me.Panel1.Location = New System.Drawing.Point(6, 43)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(427, 34)
        Me.Panel1.TabIndex = 46
        '
        'optImportBase
        '
        Me.optImportBase.AutoSize = True
        Me.optImportBase.Location = New System.Drawing.Point(317, 8)
        Me.optImportBase.Name = "optImportBase"
        Me.optImportBase.Size = New System.Drawing.Size(89, 18)
        Me.optImportBase.TabIndex = 45
        Me.optImportBase.Text = "Base Tuberia"
        Me.optImportBase.UseVisualStyleBackColor = True
        '
        'optImportTop
        '
        Me.optImportTop.AutoSize = True
        Me.optImportTop.Checked = True
        Me.optImportTop.Location = New System.Drawing.Point(201, 8)
        Me.optImportTop.Name = "optImportTop"
        Me.optImportTop.Size = New System.Drawing.Size(91, 18)
        Me.optImportTop.TabIndex = 44
        Me.optImportTop.TabStop = True
        Me.optImportTop.Text = "Clave Tuberia"
        Me.optImportTop.UseVisualStyleBackColor = True
        '
        'chkImportEjeM
        '
        Me.chkImportEjeM.AutoSize = True
        Me.chkImportEjeM.Enabled = False
        Me.chkImportEjeM.Location = New System.Drawing.Point(6, 9)
        Me.chkImportEjeM.Name = "chkImportEjeM"
        Me.chkImportEjeM.Size = New System.Drawing.Size(172, 18)
        Me.chkImportEjeM.TabIndex = 22
        Me.chkImportEjeM.Text = "Importar cotas desde Ejes_ZM"
        Me.chkImportEjeM.UseVisualStyleBackColor = True
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.Red
        Me.Label25.Location = New System.Drawing.Point(46, 21)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(226, 14)
        Me.Label25.TabIndex = 43
        Me.Label25.Text = "Se perderá el encaje de rasante actual !!"
        Me.Label25.Visible = False
        '
        'optEncajaNO
        '
        Me.optEncajaNO.AutoSize = True
        Me.optEncajaNO.Checked = True
        Me.optEncajaNO.Location = New System.Drawing.Point(351, 19)
        Me.optEncajaNO.Name = "optEncajaNO"
        Me.optEncajaNO.Size = New System.Drawing.Size(38, 18)
        Me.optEncajaNO.TabIndex = 42
        Me.optEncajaNO.TabStop = True
        Me.optEncajaNO.Text = "No"
        Me.optEncajaNO.UseVisualStyleBackColor = True
        '
        'optEncajaSI
        '
        Me.optEncajaSI.AutoSize = True
        Me.optEncajaSI.Location = New System.Drawing.Point(6, 19)
        Me.optEncajaSI.Name = "optEncajaSI"
        Me.optEncajaSI.Size = New System.Drawing.Size(34, 18)
        Me.optEncajaSI.TabIndex = 0
        Me.optEncajaSI.Text = "Sí"
        Me.optEncajaSI.UseVisualStyleBackColor = True
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Controls.Add(Me.GroupBox4)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Location = New System.Drawing.Point(4, 23)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(465, 335)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Posición y Dimensiones"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.txtFactorEjeY)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.txtZAxisL)
        Me.GroupBox5.Controls.Add(Me.txtPKPorHoja)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.chkSeparaHojas)
        Me.GroupBox5.Location = New System.Drawing.Point(7, 86)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(444, 77)
        Me.GroupBox5.TabIndex = 42
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Ejes Perfil"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(50, 48)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(129, 14)
        Me.Label12.TabIndex = 24
        Me.Label12.Text = "Amplitud Cotas  Eje Y (m)"
        '
        'txtFactorEjeY
        '
        Me.txtFactorEjeY.Location = New System.Drawing.Point(8, 19)
        Me.txtFactorEjeY.Name = "txtFactorEjeY"
        Me.txtFactorEjeY.Size = New System.Drawing.Size(36, 20)
        Me.txtFactorEjeY.TabIndex = 12
        Me.txtFactorEjeY.Text = "-99"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(50, 22)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(92, 14)
        Me.Label5.TabIndex = 13
        Me.Label5.Text = "Exageración EjeY"
        '
        'txtZAxisL
        '
        Me.txtZAxisL.Location = New System.Drawing.Point(8, 45)
        Me.txtZAxisL.Name = "txtZAxisL"
        Me.txtZAxisL.Size = New System.Drawing.Size(36, 20)
        Me.txtZAxisL.TabIndex = 23
        Me.txtZAxisL.Text = "-99"
        '
        'txtPKPorHoja
        '
        Me.txtPKPorHoja.Enabled = False
        Me.txtPKPorHoja.Location = New System.Drawing.Point(221, 42)
        Me.txtPKPorHoja.Name = "txtPKPorHoja"
        Me.txtPKPorHoja.Size = New System.Drawing.Size(36, 20)
        Me.txtPKPorHoja.TabIndex = 15
        Me.txtPKPorHoja.Text = "600"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Enabled = False
        Me.Label8.Location = New System.Drawing.Point(263, 45)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 14)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "PKs por hoja Eje X"
        '
        'chkSeparaHojas
        '
        Me.chkSeparaHojas.AutoSize = True
        Me.chkSeparaHojas.Enabled = False
        Me.chkSeparaHojas.Location = New System.Drawing.Point(221, 16)
        Me.chkSeparaHojas.Name = "chkSeparaHojas"
        Me.chkSeparaHojas.Size = New System.Drawing.Size(152, 18)
        Me.chkSeparaHojas.TabIndex = 14
        Me.chkSeparaHojas.Text = "Separar Perfiles por hojas"
        Me.chkSeparaHojas.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.GroupBox11)
        Me.GroupBox4.Controls.Add(Me.Label30)
        Me.GroupBox4.Controls.Add(Me.txtdeltaPKBox)
        Me.GroupBox4.Controls.Add(Me.txtdistanciaTitulosBarra)
        Me.GroupBox4.Controls.Add(Me.Label23)
        Me.GroupBox4.Controls.Add(Me.Label22)
        Me.GroupBox4.Controls.Add(Me.txtDistanciaGuitarraPerfil)
        Me.GroupBox4.Location = New System.Drawing.Point(7, 169)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(444, 160)
        Me.GroupBox4.TabIndex = 41
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Guitarra "
        '
        'GroupBox11
        '
        Me.GroupBox11.Controls.Add(Me.txtBoxTubH)
        Me.GroupBox11.Controls.Add(Me.Label17)
        Me.GroupBox11.Controls.Add(Me.txtBoxZH)
        Me.GroupBox11.Controls.Add(Me.txtBoxBazeZanjaH)
        Me.GroupBox11.Controls.Add(Me.Label21)
        Me.GroupBox11.Controls.Add(Me.Label18)
        Me.GroupBox11.Controls.Add(Me.Label20)
        Me.GroupBox11.Controls.Add(Me.Label15)
        Me.GroupBox11.Controls.Add(Me.txtBoxPendienteH)
        Me.GroupBox11.Controls.Add(Me.txtBoxRecobreH)
        Me.GroupBox11.Controls.Add(Me.txtBoxAlturaEscavacion)
        Me.GroupBox11.Controls.Add(Me.Label16)
        Me.GroupBox11.Controls.Add(Me.txtBoxQH)
        Me.GroupBox11.Controls.Add(Me.Label19)
        Me.GroupBox11.Location = New System.Drawing.Point(6, 45)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(432, 109)
        Me.GroupBox11.TabIndex = 49
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "Alturas Boxes"
        '
        'txtBoxTubH
        '
        Me.txtBoxTubH.Location = New System.Drawing.Point(9, 23)
        Me.txtBoxTubH.Name = "txtBoxTubH"
        Me.txtBoxTubH.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxTubH.TabIndex = 24
        Me.txtBoxTubH.Text = "-99"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(185, 26)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(84, 14)
        Me.Label17.TabIndex = 31
        Me.Label17.Text = "Cota de Terreno"
        '
        'txtBoxZH
        '
        Me.txtBoxZH.Location = New System.Drawing.Point(143, 23)
        Me.txtBoxZH.Name = "txtBoxZH"
        Me.txtBoxZH.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxZH.TabIndex = 30
        Me.txtBoxZH.Text = "-99"
        '
        'txtBoxBazeZanjaH
        '
        Me.txtBoxBazeZanjaH.Location = New System.Drawing.Point(143, 51)
        Me.txtBoxBazeZanjaH.Name = "txtBoxBazeZanjaH"
        Me.txtBoxBazeZanjaH.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxBazeZanjaH.TabIndex = 32
        Me.txtBoxBazeZanjaH.Text = "-99"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(338, 52)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(73, 14)
        Me.Label21.TabIndex = 37
        Me.Label21.Text = "Recobrimento"
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(51, 80)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(54, 14)
        Me.Label18.TabIndex = 29
        Me.Label18.Text = "Pendiente"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(185, 54)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(87, 14)
        Me.Label20.TabIndex = 33
        Me.Label20.Text = "Cota Base Zanja"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(51, 26)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(81, 14)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "Tipo de Tuberia"
        '
        'txtBoxPendienteH
        '
        Me.txtBoxPendienteH.Location = New System.Drawing.Point(9, 77)
        Me.txtBoxPendienteH.Name = "txtBoxPendienteH"
        Me.txtBoxPendienteH.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxPendienteH.TabIndex = 28
        Me.txtBoxPendienteH.Text = "-99"
        '
        'txtBoxRecobreH
        '
        Me.txtBoxRecobreH.Location = New System.Drawing.Point(296, 49)
        Me.txtBoxRecobreH.Name = "txtBoxRecobreH"
        Me.txtBoxRecobreH.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxRecobreH.TabIndex = 36
        Me.txtBoxRecobreH.Text = "-99"
        '
        'txtBoxAlturaEscavacion
        '
        Me.txtBoxAlturaEscavacion.Location = New System.Drawing.Point(296, 23)
        Me.txtBoxAlturaEscavacion.Name = "txtBoxAlturaEscavacion"
        Me.txtBoxAlturaEscavacion.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxAlturaEscavacion.TabIndex = 34
        Me.txtBoxAlturaEscavacion.Text = "-99"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(51, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(43, 14)
        Me.Label16.TabIndex = 27
        Me.Label16.Text = "Caudal "
        '
        'txtBoxQH
        '
        Me.txtBoxQH.Location = New System.Drawing.Point(9, 49)
        Me.txtBoxQH.Name = "txtBoxQH"
        Me.txtBoxQH.Size = New System.Drawing.Size(36, 20)
        Me.txtBoxQH.TabIndex = 26
        Me.txtBoxQH.Text = "-99"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(338, 26)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(95, 14)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "Altura Excavación"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(344, 22)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(81, 14)
        Me.Label30.TabIndex = 48
        Me.Label30.Text = "Delta PK Boxes"
        '
        'txtdeltaPKBox
        '
        Me.txtdeltaPKBox.Location = New System.Drawing.Point(302, 19)
        Me.txtdeltaPKBox.Name = "txtdeltaPKBox"
        Me.txtdeltaPKBox.Size = New System.Drawing.Size(36, 20)
        Me.txtdeltaPKBox.TabIndex = 47
        Me.txtdeltaPKBox.Text = "50"
        '
        'txtdistanciaTitulosBarra
        '
        Me.txtdistanciaTitulosBarra.Location = New System.Drawing.Point(143, 19)
        Me.txtdistanciaTitulosBarra.Name = "txtdistanciaTitulosBarra"
        Me.txtdistanciaTitulosBarra.Size = New System.Drawing.Size(36, 20)
        Me.txtdistanciaTitulosBarra.TabIndex = 45
        Me.txtdistanciaTitulosBarra.Text = "-99"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(185, 22)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(79, 14)
        Me.Label23.TabIndex = 46
        Me.Label23.Text = "Margen Barras"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(51, 22)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(67, 14)
        Me.Label22.TabIndex = 44
        Me.Label22.Text = "Margen EjeX"
        '
        'txtDistanciaGuitarraPerfil
        '
        Me.txtDistanciaGuitarraPerfil.Location = New System.Drawing.Point(9, 19)
        Me.txtDistanciaGuitarraPerfil.Name = "txtDistanciaGuitarraPerfil"
        Me.txtDistanciaGuitarraPerfil.Size = New System.Drawing.Size(36, 20)
        Me.txtDistanciaGuitarraPerfil.TabIndex = 43
        Me.txtDistanciaGuitarraPerfil.Text = "-99"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtSeparaV)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.txtSeparaH)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.txtYOrigenPerfil)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.txtXOrigenPerfil)
        Me.GroupBox3.Location = New System.Drawing.Point(6, 6)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(445, 74)
        Me.GroupBox3.TabIndex = 40
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Perfil longitudinal"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(264, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(159, 14)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Separación Vertical perfiles (m)"
        '
        'txtSeparaV
        '
        Me.txtSeparaV.Location = New System.Drawing.Point(222, 45)
        Me.txtSeparaV.Name = "txtSeparaV"
        Me.txtSeparaV.Size = New System.Drawing.Size(36, 20)
        Me.txtSeparaV.TabIndex = 21
        Me.txtSeparaV.Text = "-99"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Enabled = False
        Me.Label10.Location = New System.Drawing.Point(264, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(170, 14)
        Me.Label10.TabIndex = 20
        Me.Label10.Text = "Separación horizontal perfiles (m)"
        '
        'txtSeparaH
        '
        Me.txtSeparaH.Enabled = False
        Me.txtSeparaH.Location = New System.Drawing.Point(222, 19)
        Me.txtSeparaH.Name = "txtSeparaH"
        Me.txtSeparaH.Size = New System.Drawing.Size(36, 20)
        Me.txtSeparaH.TabIndex = 19
        Me.txtSeparaH.Text = "-99"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Enabled = False
        Me.Label9.Location = New System.Drawing.Point(51, 48)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(146, 14)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "Ubicar Perfiles (Y = Long. m)"
        '
        'txtYOrigenPerfil
        '
        Me.txtYOrigenPerfil.Enabled = False
        Me.txtYOrigenPerfil.Location = New System.Drawing.Point(9, 45)
        Me.txtYOrigenPerfil.Name = "txtYOrigenPerfil"
        Me.txtYOrigenPerfil.Size = New System.Drawing.Size(36, 20)
        Me.txtYOrigenPerfil.TabIndex = 17
        Me.txtYOrigenPerfil.Text = "-99"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(51, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(139, 14)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Ubicar Perfiles ( X = Lat. m)"
        '
        'txtXOrigenPerfil
        '
        Me.txtXOrigenPerfil.Location = New System.Drawing.Point(9, 19)
        Me.txtXOrigenPerfil.Name = "txtXOrigenPerfil"
        Me.txtXOrigenPerfil.Size = New System.Drawing.Size(36, 20)
        Me.txtXOrigenPerfil.TabIndex = 7
        Me.txtXOrigenPerfil.Text = "-99"
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(376, 373)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(99, 32)
        Me.cmdOK.TabIndex = 22
        Me.cmdOK.Text = "Dibujar"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'cmdVerLyr
        '
        Me.cmdVerLyr.Location = New System.Drawing.Point(6, 374)
        Me.cmdVerLyr.Name = "cmdVerLyr"
        Me.cmdVerLyr.Size = New System.Drawing.Size(98, 31)
        Me.cmdVerLyr.TabIndex = 23
        Me.cmdVerLyr.Text = "Ver Lyr"
        Me.cmdVerLyr.UseVisualStyleBackColor = True
        '
        'TabControl1
        '
        Me.TabControl1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl1.Controls.Add(Me.TabPage7)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(169, 12)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(491, 438)
        Me.TabControl1.TabIndex = 21
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(6, 450)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(93, 18)
        Me.CheckBox1.TabIndex = 23
        Me.CheckBox1.Text = "Ordena por ID"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'frmVentosasDesagues
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(672, 479)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.lstRamales)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmVentosasDesagues"
        Me.Text = "Perfiles"
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabControl1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
