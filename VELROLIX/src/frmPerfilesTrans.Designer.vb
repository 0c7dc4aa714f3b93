<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPerfilesTrans
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPerfilesTrans))
        Me.lstPerfilesL = New System.Windows.Forms.ListBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.cbxPK = New System.Windows.Forms.ComboBox()
        Me.cmdPerfilesTrans = New System.Windows.Forms.Button()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDeltaPK = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Groupbox = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmdDibujarPerfilPK = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.optPlanta = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtPlotNCol = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtPlotNLin = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMargenEntrePerfil = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.optAgrupados = New System.Windows.Forms.RadioButton()
        Me.optPerfilLong = New System.Windows.Forms.RadioButton()
        Me.optLinea = New System.Windows.Forms.RadioButton()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtInsertPK = New System.Windows.Forms.TextBox()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.Groupbox.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lstPerfilesL
        '
        Me.lstPerfilesL.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lstPerfilesL.FormattingEnabled = True
        Me.lstPerfilesL.ItemHeight = 14
        Me.lstPerfilesL.Location = New System.Drawing.Point(12, 32)
        Me.lstPerfilesL.Name = "lstPerfilesL"
        Me.lstPerfilesL.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstPerfilesL.Size = New System.Drawing.Size(187, 284)
        Me.lstPerfilesL.TabIndex = 1
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PictureBox1.Location = New System.Drawing.Point(6, 42)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(636, 277)
        Me.PictureBox1.TabIndex = 81
        Me.PictureBox1.TabStop = False
        '
        'cbxPK
        '
        Me.cbxPK.FormattingEnabled = True
        Me.cbxPK.Location = New System.Drawing.Point(44, 14)
        Me.cbxPK.Name = "cbxPK"
        Me.cbxPK.Size = New System.Drawing.Size(90, 22)
        Me.cbxPK.TabIndex = 82
        '
        'cmdPerfilesTrans
        '
        Me.cmdPerfilesTrans.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdPerfilesTrans.Location = New System.Drawing.Point(12, 352)
        Me.cmdPerfilesTrans.Name = "cmdPerfilesTrans"
        Me.cmdPerfilesTrans.Size = New System.Drawing.Size(187, 40)
        Me.cmdPerfilesTrans.TabIndex = 83
        Me.cmdPerfilesTrans.Text = "Generar Perfiles Transversales "
        Me.cmdPerfilesTrans.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label3)
        Me.SplitContainer1.Panel1.Controls.Add(Me.txtDeltaPK)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.lstPerfilesL)
        Me.SplitContainer1.Panel1.Controls.Add(Me.cmdPerfilesTrans)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProgressBar2)
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProgressBar1)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Groupbox)
        Me.SplitContainer1.Size = New System.Drawing.Size(879, 404)
        Me.SplitContainer1.SplitterDistance = 212
        Me.SplitContainer1.TabIndex = 85
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 329)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(161, 14)
        Me.Label3.TabIndex = 86
        Me.Label3.Text = "Densidad de perfiles cada... (m)"
        '
        'txtDeltaPK
        '
        Me.txtDeltaPK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDeltaPK.Location = New System.Drawing.Point(177, 326)
        Me.txtDeltaPK.Name = "txtDeltaPK"
        Me.txtDeltaPK.Size = New System.Drawing.Size(22, 20)
        Me.txtDeltaPK.TabIndex = 87
        Me.txtDeltaPK.Text = "10"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(91, 14)
        Me.Label2.TabIndex = 84
        Me.Label2.Text = "Perfil Longitudinal"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar2.Location = New System.Drawing.Point(7, 364)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(648, 12)
        Me.ProgressBar2.TabIndex = 87
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 381)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(648, 12)
        Me.ProgressBar1.TabIndex = 86
        '
        'Groupbox
        '
        Me.Groupbox.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Groupbox.Controls.Add(Me.TabPage1)
        Me.Groupbox.Controls.Add(Me.TabPage2)
        Me.Groupbox.Controls.Add(Me.TabPage3)
        Me.Groupbox.Location = New System.Drawing.Point(3, 10)
        Me.Groupbox.Name = "Groupbox"
        Me.Groupbox.SelectedIndex = 0
        Me.Groupbox.Size = New System.Drawing.Size(656, 352)
        Me.Groupbox.TabIndex = 85
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Controls.Add(Me.cmdDibujarPerfilPK)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.cbxPK)
        Me.TabPage1.Location = New System.Drawing.Point(4, 23)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(648, 325)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Visor"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cmdDibujarPerfilPK
        '
        Me.cmdDibujarPerfilPK.Location = New System.Drawing.Point(140, 14)
        Me.cmdDibujarPerfilPK.Name = "cmdDibujarPerfilPK"
        Me.cmdDibujarPerfilPK.Size = New System.Drawing.Size(190, 23)
        Me.cmdDibujarPerfilPK.TabIndex = 84
        Me.cmdDibujarPerfilPK.Text = "Insertar Perfil Singular en el PK"
        Me.cmdDibujarPerfilPK.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(20, 14)
        Me.Label1.TabIndex = 83
        Me.Label1.Text = "PK"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.optPlanta)
        Me.TabPage2.Controls.Add(Me.GroupBox3)
        Me.TabPage2.Controls.Add(Me.optAgrupados)
        Me.TabPage2.Controls.Add(Me.optPerfilLong)
        Me.TabPage2.Controls.Add(Me.optLinea)
        Me.TabPage2.Location = New System.Drawing.Point(4, 23)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(685, 535)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Configuración"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'optPlanta
        '
        Me.optPlanta.AutoSize = True
        Me.optPlanta.Checked = True
        Me.optPlanta.Location = New System.Drawing.Point(18, 33)
        Me.optPlanta.Name = "optPlanta"
        Me.optPlanta.Size = New System.Drawing.Size(125, 18)
        Me.optPlanta.TabIndex = 6
        Me.optPlanta.TabStop = True
        Me.optPlanta.Text = "Perfiles Sobre Planta"
        Me.optPlanta.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtPlotNCol)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Controls.Add(Me.txtPlotNLin)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.txtMargenEntrePerfil)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Location = New System.Drawing.Point(18, 105)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(191, 110)
        Me.GroupBox3.TabIndex = 5
        Me.GroupBox3.TabStop = False
        '
        'txtPlotNCol
        '
        Me.txtPlotNCol.Location = New System.Drawing.Point(6, 71)
        Me.txtPlotNCol.Name = "txtPlotNCol"
        Me.txtPlotNCol.Size = New System.Drawing.Size(36, 20)
        Me.txtPlotNCol.TabIndex = 90
        Me.txtPlotNCol.Text = "5"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(48, 74)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(83, 14)
        Me.Label6.TabIndex = 91
        Me.Label6.Text = "Nº de columnas"
        '
        'txtPlotNLin
        '
        Me.txtPlotNLin.Location = New System.Drawing.Point(6, 45)
        Me.txtPlotNLin.Name = "txtPlotNLin"
        Me.txtPlotNLin.Size = New System.Drawing.Size(36, 20)
        Me.txtPlotNLin.TabIndex = 88
        Me.txtPlotNLin.Text = "8"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(48, 48)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(65, 14)
        Me.Label5.TabIndex = 89
        Me.Label5.Text = "Nº de líneas"
        '
        'txtMargenEntrePerfil
        '
        Me.txtMargenEntrePerfil.Location = New System.Drawing.Point(6, 19)
        Me.txtMargenEntrePerfil.Name = "txtMargenEntrePerfil"
        Me.txtMargenEntrePerfil.Size = New System.Drawing.Size(36, 20)
        Me.txtMargenEntrePerfil.TabIndex = 86
        Me.txtMargenEntrePerfil.Text = "10"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(48, 22)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(118, 14)
        Me.Label4.TabIndex = 87
        Me.Label4.Text = "Distancia entre Perfiles"
        '
        'optAgrupados
        '
        Me.optAgrupados.AutoSize = True
        Me.optAgrupados.Location = New System.Drawing.Point(18, 81)
        Me.optAgrupados.Name = "optAgrupados"
        Me.optAgrupados.Size = New System.Drawing.Size(117, 18)
        Me.optAgrupados.TabIndex = 4
        Me.optAgrupados.Text = "Perfiles Agrupados"
        Me.optAgrupados.UseVisualStyleBackColor = True
        '
        'optPerfilLong
        '
        Me.optPerfilLong.AutoSize = True
        Me.optPerfilLong.Location = New System.Drawing.Point(18, 9)
        Me.optPerfilLong.Name = "optPerfilLong"
        Me.optPerfilLong.Size = New System.Drawing.Size(180, 18)
        Me.optPerfilLong.TabIndex = 2
        Me.optPerfilLong.Text = "Perfiles Sobre Perfil Longitudinal"
        Me.optPerfilLong.UseVisualStyleBackColor = True
        '
        'optLinea
        '
        Me.optLinea.AutoSize = True
        Me.optLinea.Location = New System.Drawing.Point(18, 57)
        Me.optLinea.Name = "optLinea"
        Me.optLinea.Size = New System.Drawing.Size(191, 18)
        Me.optLinea.TabIndex = 0
        Me.optLinea.Text = "Perfiles Alineados Horizontalmente"
        Me.optLinea.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button2)
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.Label7)
        Me.TabPage3.Controls.Add(Me.txtInsertPK)
        Me.TabPage3.Controls.Add(Me.RichTextBox1)
        Me.TabPage3.Controls.Add(Me.Label8)
        Me.TabPage3.Location = New System.Drawing.Point(4, 23)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(648, 325)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "PKs Singulares"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(464, 22)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(168, 41)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Borrar PKs Singulares"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(284, 213)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Insertar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(24, 217)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 14)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "PK del perfil singular a insertar"
        '
        'txtInsertPK
        '
        Me.txtInsertPK.Location = New System.Drawing.Point(202, 214)
        Me.txtInsertPK.Name = "txtInsertPK"
        Me.txtInsertPK.Size = New System.Drawing.Size(58, 20)
        Me.txtInsertPK.TabIndex = 2
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.Location = New System.Drawing.Point(21, 69)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(611, 138)
        Me.RichTextBox1.TabIndex = 1
        Me.RichTextBox1.Text = resources.GetString("RichTextBox1.Text")
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(24, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(204, 14)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "PENDIENTE TERMINAR DE IMPLEMENTAR!"
        '
        'frmPerfilesTrans
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(879, 404)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmPerfilesTrans"
        Me.Text = "Perfiles Transversales"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.Groupbox.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lstPerfilesL As System.Windows.Forms.ListBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents cbxPK As System.Windows.Forms.ComboBox
    Friend WithEvents cmdPerfilesTrans As System.Windows.Forms.Button
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdDibujarPerfilPK As System.Windows.Forms.Button
    Friend WithEvents Groupbox As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents optPlanta As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtPlotNCol As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtPlotNLin As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtMargenEntrePerfil As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents optAgrupados As System.Windows.Forms.RadioButton
    Friend WithEvents optPerfilLong As System.Windows.Forms.RadioButton
    Friend WithEvents optLinea As System.Windows.Forms.RadioButton
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDeltaPK As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Label7 As Label
    Friend WithEvents txtInsertPK As TextBox
End Class
