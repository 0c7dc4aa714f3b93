<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPiezasEspeciales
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
        Me.lblRedes = New System.Windows.Forms.Label()
        Me.dgvPiezas = New System.Windows.Forms.DataGridView()
        Me.colRed = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colNodo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colArco = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colRamal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPk = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cmdCerrar = New System.Windows.Forms.Button()
        CType(Me.dgvPiezas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblRedes
        '
        Me.lblRedes.AutoSize = True
        Me.lblRedes.Location = New System.Drawing.Point(12, 9)
        Me.lblRedes.Name = "lblRedes"
        Me.lblRedes.Size = New System.Drawing.Size(0, 14)
        Me.lblRedes.TabIndex = 0
        '
        'dgvPiezas
        '
        Me.dgvPiezas.AllowUserToAddRows = False
        Me.dgvPiezas.AllowUserToDeleteRows = False
        Me.dgvPiezas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvPiezas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvPiezas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colRed, Me.colTipo, Me.colNodo, Me.colArco, Me.colRamal, Me.colPk})
        Me.dgvPiezas.Location = New System.Drawing.Point(12, 30)
        Me.dgvPiezas.Name = "dgvPiezas"
        Me.dgvPiezas.ReadOnly = True
        Me.dgvPiezas.RowHeadersVisible = False
        Me.dgvPiezas.Size = New System.Drawing.Size(560, 330)
        Me.dgvPiezas.TabIndex = 1
        '
        'colRed
        '
        Me.colRed.HeaderText = "Red"
        Me.colRed.Name = "colRed"
        Me.colRed.Width = 80
        '
        'colTipo
        '
        Me.colTipo.HeaderText = "Tipo"
        Me.colTipo.Name = "colTipo"
        '
        'colNodo
        '
        Me.colNodo.HeaderText = "Nodo"
        Me.colNodo.Name = "colNodo"
        Me.colNodo.Width = 80
        '
        'colArco
        '
        Me.colArco.HeaderText = "Arco"
        Me.colArco.Name = "colArco"
        Me.colArco.Width = 80
        '
        'colRamal
        '
        Me.colRamal.HeaderText = "Ramal"
        Me.colRamal.Name = "colRamal"
        Me.colRamal.Width = 60
        '
        'colPk
        '
        Me.colPk.HeaderText = "Pk (m)"
        Me.colPk.Name = "colPk"
        Me.colPk.Width = 80
        '
        'cmdCerrar
        '
        Me.cmdCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerrar.Location = New System.Drawing.Point(497, 368)
        Me.cmdCerrar.Name = "cmdCerrar"
        Me.cmdCerrar.Size = New System.Drawing.Size(75, 26)
        Me.cmdCerrar.TabIndex = 2
        Me.cmdCerrar.Text = "Cerrar"
        Me.cmdCerrar.UseVisualStyleBackColor = True
        '
        'frmPiezasEspeciales
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 404)
        Me.Controls.Add(Me.cmdCerrar)
        Me.Controls.Add(Me.dgvPiezas)
        Me.Controls.Add(Me.lblRedes)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmPiezasEspeciales"
        Me.Text = "Piezas especiales"
        CType(Me.dgvPiezas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblRedes As System.Windows.Forms.Label
    Friend WithEvents dgvPiezas As System.Windows.Forms.DataGridView
    Friend WithEvents colRed As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTipo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colNodo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colArco As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colRamal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPk As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cmdCerrar As System.Windows.Forms.Button
End Class
