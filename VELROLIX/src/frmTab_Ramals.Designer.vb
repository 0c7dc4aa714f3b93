<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTab_Ramals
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
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.cmdCancelar = New System.Windows.Forms.Button()
        Me.cmdGuardar = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.cmdRefrescarPKs = New System.Windows.Forms.Button()
        Me.ObjectID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Red = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IDRamal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ramal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pkini = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clave_obra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.contratista = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ramal_obra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ramal_Explota = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Projecte = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Obra = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdCancelar.Location = New System.Drawing.Point(12, 446)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(113, 25)
        Me.cmdCancelar.TabIndex = 6
        Me.cmdCancelar.Text = "Cancelar"
        Me.cmdCancelar.UseVisualStyleBackColor = True
        '
        'cmdGuardar
        '
        Me.cmdGuardar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdGuardar.Enabled = False
        Me.cmdGuardar.Location = New System.Drawing.Point(1118, 445)
        Me.cmdGuardar.Name = "cmdGuardar"
        Me.cmdGuardar.Size = New System.Drawing.Size(155, 25)
        Me.cmdGuardar.TabIndex = 5
        Me.cmdGuardar.Text = "Recalcular PKs"
        Me.cmdGuardar.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridView1.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridView1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridView1.ColumnHeadersHeight = 30
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ObjectID, Me.Red, Me.IDRamal, Me.Ramal, Me.pkini, Me.clave_obra, Me.contratista, Me.ramal_obra, Me.Ramal_Explota, Me.Projecte, Me.Obra})
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridView1.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridView1.Location = New System.Drawing.Point(12, 1)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.RowHeadersWidth = 30
        Me.DataGridView1.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DataGridView1.Size = New System.Drawing.Size(1261, 405)
        Me.DataGridView1.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.ForeColor = System.Drawing.Color.Red
        Me.Label1.Location = New System.Drawing.Point(131, 452)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(385, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Deberá apretar ""Recalcular PKs"" para actualizar  PK de los ramales modificados"
        Me.Label1.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 412)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1100, 25)
        Me.ProgressBar1.TabIndex = 8
        Me.ProgressBar1.Visible = False
        '
        'cmdRefrescarPKs
        '
        Me.cmdRefrescarPKs.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRefrescarPKs.Location = New System.Drawing.Point(1118, 412)
        Me.cmdRefrescarPKs.Name = "cmdRefrescarPKs"
        Me.cmdRefrescarPKs.Size = New System.Drawing.Size(155, 25)
        Me.cmdRefrescarPKs.TabIndex = 9
        Me.cmdRefrescarPKs.Text = "SincronizarTodo"
        Me.cmdRefrescarPKs.UseVisualStyleBackColor = True
        '
        'ObjectID
        '
        Me.ObjectID.HeaderText = "ObjectID"
        Me.ObjectID.Name = "ObjectID"
        Me.ObjectID.Visible = False
        '
        'Red
        '
        Me.Red.HeaderText = "Red"
        Me.Red.Name = "Red"
        Me.Red.Width = 50
        '
        'IDRamal
        '
        Me.IDRamal.HeaderText = "ID Ramal"
        Me.IDRamal.Name = "IDRamal"
        Me.IDRamal.Width = 60
        '
        'Ramal
        '
        Me.Ramal.HeaderText = "Nombre Ramal"
        Me.Ramal.Name = "Ramal"
        Me.Ramal.Width = 180
        '
        'pkini
        '
        Me.pkini.HeaderText = "Pk Ini"
        Me.pkini.Name = "pkini"
        Me.pkini.Width = 50
        '
        'clave_obra
        '
        Me.clave_obra.HeaderText = "OT (4#)"
        Me.clave_obra.MaxInputLength = 4
        Me.clave_obra.Name = "clave_obra"
        Me.clave_obra.Width = 60
        '
        'contratista
        '
        Me.contratista.HeaderText = "Contratista"
        Me.contratista.Name = "contratista"
        Me.contratista.Width = 180
        '
        'ramal_obra
        '
        Me.ramal_obra.HeaderText = "Ramal Obra"
        Me.ramal_obra.Name = "ramal_obra"
        Me.ramal_obra.Width = 200
        '
        'Ramal_Explota
        '
        Me.Ramal_Explota.HeaderText = "Ramal Explotación"
        Me.Ramal_Explota.Name = "Ramal_Explota"
        Me.Ramal_Explota.Width = 200
        '
        'Projecte
        '
        Me.Projecte.HeaderText = "Projecte"
        Me.Projecte.Name = "Projecte"
        Me.Projecte.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Projecte.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Projecte.Width = 50
        '
        'Obra
        '
        Me.Obra.HeaderText = "Obra"
        Me.Obra.Name = "Obra"
        Me.Obra.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Obra.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Obra.Width = 50
        '
        'frmTab_Ramals
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.ClientSize = New System.Drawing.Size(1285, 482)
        Me.Controls.Add(Me.cmdRefrescarPKs)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdGuardar)
        Me.Controls.Add(Me.DataGridView1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmTab_Ramals"
        Me.Text = "Tabla de Nombre de Ramales"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdGuardar As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents Label1 As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents cmdRefrescarPKs As Button
    Friend WithEvents ObjectID As DataGridViewTextBoxColumn
    Friend WithEvents Red As DataGridViewTextBoxColumn
    Friend WithEvents IDRamal As DataGridViewTextBoxColumn
    Friend WithEvents Ramal As DataGridViewTextBoxColumn
    Friend WithEvents pkini As DataGridViewTextBoxColumn
    Friend WithEvents clave_obra As DataGridViewTextBoxColumn
    Friend WithEvents contratista As DataGridViewTextBoxColumn
    Friend WithEvents ramal_obra As DataGridViewTextBoxColumn
    Friend WithEvents Ramal_Explota As DataGridViewTextBoxColumn
    Friend WithEvents Projecte As DataGridViewCheckBoxColumn
    Friend WithEvents Obra As DataGridViewCheckBoxColumn
End Class
