<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInfoHid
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
        Me.lblID = New System.Windows.Forms.Label()
        Me.dgvParcelas = New System.Windows.Forms.DataGridView()
        Me.colIDPar = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colExplotacio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colTurno = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSup = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colPMin = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.cmdCerrar = New System.Windows.Forms.Button()
        CType(Me.dgvParcelas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblID
        '
        Me.lblID.AutoSize = True
        Me.lblID.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblID.Location = New System.Drawing.Point(12, 9)
        Me.lblID.Name = "lblID"
        Me.lblID.Size = New System.Drawing.Size(0, 16)
        Me.lblID.TabIndex = 0
        '
        'dgvParcelas
        '
        Me.dgvParcelas.AllowUserToAddRows = False
        Me.dgvParcelas.AllowUserToDeleteRows = False
        Me.dgvParcelas.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvParcelas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvParcelas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colIDPar, Me.colExplotacio, Me.colTurno, Me.colSup, Me.colPMin})
        Me.dgvParcelas.Location = New System.Drawing.Point(12, 32)
        Me.dgvParcelas.Name = "dgvParcelas"
        Me.dgvParcelas.ReadOnly = True
        Me.dgvParcelas.RowHeadersVisible = False
        Me.dgvParcelas.Size = New System.Drawing.Size(460, 250)
        Me.dgvParcelas.TabIndex = 1
        '
        'colIDPar
        '
        Me.colIDPar.HeaderText = "Parcela"
        Me.colIDPar.Name = "colIDPar"
        '
        'colExplotacio
        '
        Me.colExplotacio.HeaderText = "Explotación"
        Me.colExplotacio.Name = "colExplotacio"
        '
        'colTurno
        '
        Me.colTurno.HeaderText = "Turno"
        Me.colTurno.Name = "colTurno"
        Me.colTurno.Width = 60
        '
        'colSup
        '
        Me.colSup.HeaderText = "Superficie (ha)"
        Me.colSup.Name = "colSup"
        Me.colSup.Width = 90
        '
        'colPMin
        '
        Me.colPMin.HeaderText = "PMin (m)"
        Me.colPMin.Name = "colPMin"
        Me.colPMin.Width = 70
        '
        'lblTotal
        '
        Me.lblTotal.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Location = New System.Drawing.Point(12, 294)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(0, 14)
        Me.lblTotal.TabIndex = 2
        '
        'cmdCerrar
        '
        Me.cmdCerrar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCerrar.Location = New System.Drawing.Point(397, 288)
        Me.cmdCerrar.Name = "cmdCerrar"
        Me.cmdCerrar.Size = New System.Drawing.Size(75, 26)
        Me.cmdCerrar.TabIndex = 3
        Me.cmdCerrar.Text = "Cerrar"
        Me.cmdCerrar.UseVisualStyleBackColor = True
        '
        'frmInfoHid
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 324)
        Me.Controls.Add(Me.cmdCerrar)
        Me.Controls.Add(Me.lblTotal)
        Me.Controls.Add(Me.dgvParcelas)
        Me.Controls.Add(Me.lblID)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmInfoHid"
        Me.Text = "Información Hidrante"
        CType(Me.dgvParcelas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents dgvParcelas As System.Windows.Forms.DataGridView
    Friend WithEvents colIDPar As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colExplotacio As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colTurno As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colSup As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents colPMin As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents cmdCerrar As System.Windows.Forms.Button
End Class
