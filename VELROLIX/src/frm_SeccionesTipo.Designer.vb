<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_SeccionesTipo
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
        Me.cmdDibujar = New System.Windows.Forms.Button()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdGuardar = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtProfTotal_Zanja = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txta = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtd = New System.Windows.Forms.TextBox()
        Me.txtPend2 = New System.Windows.Forms.TextBox()
        Me.txtPend1 = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtTV = New System.Windows.Forms.TextBox()
        Me.txtZH3 = New System.Windows.Forms.TextBox()
        Me.txtE2 = New System.Windows.Forms.TextBox()
        Me.txtAlfa = New System.Windows.Forms.TextBox()
        Me.txtE1 = New System.Windows.Forms.TextBox()
        Me.txtDN = New System.Windows.Forms.TextBox()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.cmdAdd = New System.Windows.Forms.Button()
        Me.cmdRemove = New System.Windows.Forms.Button()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtLTotalMax = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkVol1 = New System.Windows.Forms.CheckBox()
        Me.txtMat1 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtZona1Extra = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.chkVol2 = New System.Windows.Forms.CheckBox()
        Me.optHClave = New System.Windows.Forms.RadioButton()
        Me.optH2Fija = New System.Windows.Forms.RadioButton()
        Me.txtMat2 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.chkVol3 = New System.Windows.Forms.CheckBox()
        Me.txtMat3 = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtH3Corte = New System.Windows.Forms.TextBox()
        Me.txtMat4 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.chkVol0 = New System.Windows.Forms.CheckBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdDibujar
        '
        Me.cmdDibujar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdDibujar.Location = New System.Drawing.Point(12, 483)
        Me.cmdDibujar.Name = "cmdDibujar"
        Me.cmdDibujar.Size = New System.Drawing.Size(85, 30)
        Me.cmdDibujar.TabIndex = 78
        Me.cmdDibujar.Text = "Refrescar"
        Me.cmdDibujar.UseVisualStyleBackColor = True
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancelar.Location = New System.Drawing.Point(371, 483)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(90, 30)
        Me.cmdCancelar.TabIndex = 77
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdGuardar.Location = New System.Drawing.Point(467, 483)
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(90, 30)
        Me.cmdGuardar.TabIndex = 76
        Me.cmdGuardar.Text = "Guardar"
        Me.cmdGuardar.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(563, 13)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(536, 500)
        Me.PictureBox1.TabIndex = 75
        Me.PictureBox1.TabStop = False
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(45, 140)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(141, 14)
        Me.Label11.TabIndex = 74
        Me.Label11.Text = "Profundidad Total Zanjal (m)"
        '
        'txtProfTotal_Zanja
        '
        Me.txtProfTotal_Zanja.Location = New System.Drawing.Point(6, 137)
        Me.txtProfTotal_Zanja.Name = "txtProfTotal_Zanja"
        Me.txtProfTotal_Zanja.Size = New System.Drawing.Size(33, 20)
        Me.txtProfTotal_Zanja.TabIndex = 11
        Me.txtProfTotal_Zanja.Text = "3"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(45, 32)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(127, 14)
        Me.Label10.TabIndex = 72
        Me.Label10.Text = "Altura tierra vegetal (cm)"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(45, 61)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(111, 14)
        Me.Label9.TabIndex = 71
        Me.Label9.Text = "Sobre ancho TV (cm)"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(45, 59)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(121, 14)
        Me.Label8.TabIndex = 70
        Me.Label8.Text = "Sobre ancho base (cm)"
        '
        'txta
        '
        Me.txta.Location = New System.Drawing.Point(6, 57)
        Me.txta.Name = "txta"
        Me.txta.Size = New System.Drawing.Size(33, 20)
        Me.txta.TabIndex = 9
        Me.txta.Text = "10"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(45, 60)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(180, 14)
        Me.Label7.TabIndex = 68
        Me.Label7.Text = "Altura cambio pendiente taludes (m)"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(84, 88)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(97, 14)
        Me.Label5.TabIndex = 67
        Me.Label5.Text = "Pendiente Talud1/2"
        '
        'txtd
        '
        Me.txtd.Location = New System.Drawing.Point(6, 56)
        Me.txtd.Name = "txtd"
        Me.txtd.Size = New System.Drawing.Size(33, 20)
        Me.txtd.TabIndex = 2
        Me.txtd.Text = "30"
        '
        'txtPend2
        '
        Me.txtPend2.Location = New System.Drawing.Point(45, 85)
        Me.txtPend2.Name = "txtPend2"
        Me.txtPend2.Size = New System.Drawing.Size(33, 20)
        Me.txtPend2.TabIndex = 7
        Me.txtPend2.Text = "2"
        '
        'txtPend1
        '
        Me.txtPend1.Location = New System.Drawing.Point(6, 85)
        Me.txtPend1.Name = "txtPend1"
        Me.txtPend1.Size = New System.Drawing.Size(33, 20)
        Me.txtPend1.TabIndex = 6
        Me.txtPend1.Text = "4"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(41, 82)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(61, 14)
        Me.Label4.TabIndex = 63
        Me.Label4.Text = "Altura (cm)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(45, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(33, 14)
        Me.Label3.TabIndex = 62
        Me.Label3.Text = "Alfa1"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 31)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 14)
        Me.Label2.TabIndex = 61
        Me.Label2.Text = "Base cama (cm)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 114)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 14)
        Me.Label1.TabIndex = 60
        Me.Label1.Text = "DN (mm)"
        '
        'txtTV
        '
        Me.txtTV.Location = New System.Drawing.Point(6, 29)
        Me.txtTV.Name = "txtTV"
        Me.txtTV.Size = New System.Drawing.Size(33, 20)
        Me.txtTV.TabIndex = 8
        Me.txtTV.Text = "40"
        '
        'txtZH3
        '
        Me.txtZH3.Location = New System.Drawing.Point(6, 57)
        Me.txtZH3.Name = "txtZH3"
        Me.txtZH3.Size = New System.Drawing.Size(33, 20)
        Me.txtZH3.TabIndex = 5
        Me.txtZH3.Text = "1,8"
        '
        'txtE2
        '
        Me.txtE2.Location = New System.Drawing.Point(5, 79)
        Me.txtE2.Name = "txtE2"
        Me.txtE2.Size = New System.Drawing.Size(33, 20)
        Me.txtE2.TabIndex = 4
        Me.txtE2.Text = "50"
        '
        'txtAlfa
        '
        Me.txtAlfa.Location = New System.Drawing.Point(6, 84)
        Me.txtAlfa.Name = "txtAlfa"
        Me.txtAlfa.Size = New System.Drawing.Size(33, 20)
        Me.txtAlfa.TabIndex = 3
        Me.txtAlfa.Text = "150"
        '
        'txtE1
        '
        Me.txtE1.Location = New System.Drawing.Point(6, 28)
        Me.txtE1.Name = "txtE1"
        Me.txtE1.Size = New System.Drawing.Size(33, 20)
        Me.txtE1.TabIndex = 1
        Me.txtE1.Text = "10"
        '
        'txtDN
        '
        Me.txtDN.Location = New System.Drawing.Point(6, 111)
        Me.txtDN.Name = "txtDN"
        Me.txtDN.Size = New System.Drawing.Size(33, 20)
        Me.txtDN.TabIndex = 10
        Me.txtDN.Text = "600"
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToResizeRows = False
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(12, 13)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 10
        Me.DataGridView1.Size = New System.Drawing.Size(257, 249)
        Me.DataGridView1.TabIndex = 53
        '
        'cmdAdd
        '
        Me.cmdAdd.Location = New System.Drawing.Point(239, 268)
        Me.cmdAdd.Name = "cmdAdd"
        Me.cmdAdd.Size = New System.Drawing.Size(30, 29)
        Me.cmdAdd.TabIndex = 79
        Me.cmdAdd.Text = "+"
        Me.cmdAdd.UseVisualStyleBackColor = True
        '
        'cmdRemove
        '
        Me.cmdRemove.Location = New System.Drawing.Point(207, 268)
        Me.cmdRemove.Name = "cmdRemove"
        Me.cmdRemove.Size = New System.Drawing.Size(30, 29)
        Me.cmdRemove.TabIndex = 80
        Me.cmdRemove.Text = "-"
        Me.cmdRemove.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(45, 33)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 14)
        Me.Label6.TabIndex = 82
        Me.Label6.Text = "Ancho máximo total (m)"
        '
        'txtLTotalMax
        '
        Me.txtLTotalMax.Location = New System.Drawing.Point(6, 31)
        Me.txtLTotalMax.Name = "txtLTotalMax"
        Me.txtLTotalMax.Size = New System.Drawing.Size(33, 20)
        Me.txtLTotalMax.TabIndex = 81
        Me.txtLTotalMax.Text = "4"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkVol1)
        Me.GroupBox1.Controls.Add(Me.txtMat1)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.txtZona1Extra)
        Me.GroupBox1.Controls.Add(Me.txtE1)
        Me.GroupBox1.Controls.Add(Me.txtAlfa)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtd)
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Location = New System.Drawing.Point(281, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(276, 143)
        Me.GroupBox1.TabIndex = 83
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Zona 1"
        '
        'chkVol1
        '
        Me.chkVol1.AutoSize = True
        Me.chkVol1.Location = New System.Drawing.Point(182, 119)
        Me.chkVol1.Name = "chkVol1"
        Me.chkVol1.Size = New System.Drawing.Size(86, 18)
        Me.chkVol1.TabIndex = 78
        Me.chkVol1.Text = "Computa Vol"
        Me.chkVol1.UseVisualStyleBackColor = True
        '
        'txtMat1
        '
        Me.txtMat1.Location = New System.Drawing.Point(237, 92)
        Me.txtMat1.Name = "txtMat1"
        Me.txtMat1.Size = New System.Drawing.Size(33, 20)
        Me.txtMat1.TabIndex = 77
        Me.txtMat1.Text = "1"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(179, 95)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(44, 14)
        Me.Label15.TabIndex = 76
        Me.Label15.Text = "Material"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(45, 113)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(57, 14)
        Me.Label12.TabIndex = 72
        Me.Label12.Text = "Extra (cm)"
        '
        'txtZona1Extra
        '
        Me.txtZona1Extra.Location = New System.Drawing.Point(6, 110)
        Me.txtZona1Extra.Name = "txtZona1Extra"
        Me.txtZona1Extra.Size = New System.Drawing.Size(33, 20)
        Me.txtZona1Extra.TabIndex = 71
        Me.txtZona1Extra.Text = "0"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.chkVol2)
        Me.GroupBox2.Controls.Add(Me.optHClave)
        Me.GroupBox2.Controls.Add(Me.optH2Fija)
        Me.GroupBox2.Controls.Add(Me.txtMat2)
        Me.GroupBox2.Controls.Add(Me.Label16)
        Me.GroupBox2.Controls.Add(Me.txtE2)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Location = New System.Drawing.Point(281, 166)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(276, 108)
        Me.GroupBox2.TabIndex = 84
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Zona 2 (Material 2)"
        '
        'chkVol2
        '
        Me.chkVol2.AutoSize = True
        Me.chkVol2.Location = New System.Drawing.Point(182, 84)
        Me.chkVol2.Name = "chkVol2"
        Me.chkVol2.Size = New System.Drawing.Size(86, 18)
        Me.chkVol2.TabIndex = 82
        Me.chkVol2.Text = "Computa Vol"
        Me.chkVol2.UseVisualStyleBackColor = True
        '
        'optHClave
        '
        Me.optHClave.AutoSize = True
        Me.optHClave.Location = New System.Drawing.Point(8, 53)
        Me.optHClave.Name = "optHClave"
        Me.optHClave.Size = New System.Drawing.Size(91, 18)
        Me.optHClave.TabIndex = 81
        Me.optHClave.Text = "Clave Tuberia"
        Me.optHClave.UseVisualStyleBackColor = True
        '
        'optH2Fija
        '
        Me.optH2Fija.AutoSize = True
        Me.optH2Fija.Checked = True
        Me.optH2Fija.Location = New System.Drawing.Point(8, 29)
        Me.optH2Fija.Name = "optH2Fija"
        Me.optH2Fija.Size = New System.Drawing.Size(88, 18)
        Me.optH2Fija.TabIndex = 80
        Me.optH2Fija.TabStop = True
        Me.optH2Fija.Text = "Sobre Zona1"
        Me.optH2Fija.UseVisualStyleBackColor = True
        '
        'txtMat2
        '
        Me.txtMat2.Location = New System.Drawing.Point(237, 55)
        Me.txtMat2.Name = "txtMat2"
        Me.txtMat2.Size = New System.Drawing.Size(33, 20)
        Me.txtMat2.TabIndex = 79
        Me.txtMat2.Text = "2"
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(179, 59)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 14)
        Me.Label16.TabIndex = 78
        Me.Label16.Text = "Material"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.chkVol3)
        Me.GroupBox3.Controls.Add(Me.txtMat3)
        Me.GroupBox3.Controls.Add(Me.Label14)
        Me.GroupBox3.Controls.Add(Me.txtH3Corte)
        Me.GroupBox3.Controls.Add(Me.txtMat4)
        Me.GroupBox3.Controls.Add(Me.Label13)
        Me.GroupBox3.Location = New System.Drawing.Point(275, 280)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(281, 105)
        Me.GroupBox3.TabIndex = 85
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Zonas 3 y 4 (Material 3)"
        '
        'chkVol3
        '
        Me.chkVol3.AutoSize = True
        Me.chkVol3.Location = New System.Drawing.Point(188, 79)
        Me.chkVol3.Name = "chkVol3"
        Me.chkVol3.Size = New System.Drawing.Size(86, 18)
        Me.chkVol3.TabIndex = 79
        Me.chkVol3.Text = "Computa Vol"
        Me.chkVol3.UseVisualStyleBackColor = True
        '
        'txtMat3
        '
        Me.txtMat3.Location = New System.Drawing.Point(207, 50)
        Me.txtMat3.Name = "txtMat3"
        Me.txtMat3.Size = New System.Drawing.Size(31, 20)
        Me.txtMat3.TabIndex = 75
        Me.txtMat3.Text = "3"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(151, 53)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(44, 14)
        Me.Label14.TabIndex = 74
        Me.Label14.Text = "Material"
        '
        'txtH3Corte
        '
        Me.txtH3Corte.Location = New System.Drawing.Point(11, 23)
        Me.txtH3Corte.Name = "txtH3Corte"
        Me.txtH3Corte.Size = New System.Drawing.Size(32, 20)
        Me.txtH3Corte.TabIndex = 69
        Me.txtH3Corte.Text = "0"
        '
        'txtMat4
        '
        Me.txtMat4.Location = New System.Drawing.Point(243, 50)
        Me.txtMat4.Name = "txtMat4"
        Me.txtMat4.Size = New System.Drawing.Size(31, 20)
        Me.txtMat4.TabIndex = 73
        Me.txtMat4.Text = "4"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(49, 26)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(138, 14)
        Me.Label13.TabIndex = 70
        Me.Label13.Text = "Altura sobre base de zanja"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.chkVol0)
        Me.GroupBox4.Controls.Add(Me.txtTV)
        Me.GroupBox4.Controls.Add(Me.txta)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Location = New System.Drawing.Point(275, 391)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(281, 90)
        Me.GroupBox4.TabIndex = 86
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Zona Terra Vegetal (Material 0)"
        '
        'chkVol0
        '
        Me.chkVol0.AutoSize = True
        Me.chkVol0.Location = New System.Drawing.Point(188, 61)
        Me.chkVol0.Name = "chkVol0"
        Me.chkVol0.Size = New System.Drawing.Size(86, 18)
        Me.chkVol0.TabIndex = 80
        Me.chkVol0.Text = "Computa Vol"
        Me.chkVol0.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.txtZH3)
        Me.GroupBox5.Controls.Add(Me.txtPend1)
        Me.GroupBox5.Controls.Add(Me.txtProfTotal_Zanja)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.txtPend2)
        Me.GroupBox5.Controls.Add(Me.txtLTotalMax)
        Me.GroupBox5.Controls.Add(Me.Label5)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.txtDN)
        Me.GroupBox5.Controls.Add(Me.Label1)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 303)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(257, 174)
        Me.GroupBox5.TabIndex = 73
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Sección Tipo"
        '
        'frm_SeccionesTipo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1102, 525)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmdRemove)
        Me.Controls.Add(Me.cmdAdd)
        Me.Controls.Add(Me.cmdDibujar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdGuardar)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frm_SeccionesTipo"
        Me.Text = "Secciones Tipo"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdDibujar As System.Windows.Forms.Button
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdGuardar As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtProfTotal_Zanja As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txta As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtd As System.Windows.Forms.TextBox
    Friend WithEvents txtPend2 As System.Windows.Forms.TextBox
    Friend WithEvents txtPend1 As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtTV As System.Windows.Forms.TextBox
    Friend WithEvents txtZH3 As System.Windows.Forms.TextBox
    Friend WithEvents txtE2 As System.Windows.Forms.TextBox
    Friend WithEvents txtAlfa As System.Windows.Forms.TextBox
    Friend WithEvents txtE1 As System.Windows.Forms.TextBox
    Friend WithEvents txtDN As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdRemove As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtLTotalMax As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtZona1Extra As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtH3Corte As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtMat1 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtMat2 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtMat3 As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtMat4 As System.Windows.Forms.TextBox
    Friend WithEvents optHClave As System.Windows.Forms.RadioButton
    Friend WithEvents optH2Fija As System.Windows.Forms.RadioButton
    Friend WithEvents chkVol1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkVol2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkVol3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkVol0 As System.Windows.Forms.CheckBox
End Class
