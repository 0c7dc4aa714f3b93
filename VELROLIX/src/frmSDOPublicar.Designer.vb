<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmSDOPublicar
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
        Dim DataGridViewCellStyle26 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle27 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle28 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle29 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.dgridSDOPublicar = New System.Windows.Forms.DataGridView()
        Me.IDRamal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.clave_obra = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ramal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.contratista = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pki = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pkf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MovTerras = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.TramsTuberias = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Hidrantes = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.arquetas = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Terciarias = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.publicar = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        CType(Me.dgridSDOPublicar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgridSDOPublicar
        '
        Me.dgridSDOPublicar.AllowUserToAddRows = False
        Me.dgridSDOPublicar.AllowUserToDeleteRows = False
        DataGridViewCellStyle26.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.dgridSDOPublicar.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle26
        Me.dgridSDOPublicar.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgridSDOPublicar.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle27.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle27.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle27.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle27.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle27.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle27.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle27.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgridSDOPublicar.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle27
        Me.dgridSDOPublicar.ColumnHeadersHeight = 60
        Me.dgridSDOPublicar.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgridSDOPublicar.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.IDRamal, Me.clave_obra, Me.Ramal, Me.contratista, Me.pki, Me.pkf, Me.MovTerras, Me.TramsTuberias, Me.Hidrantes, Me.arquetas, Me.Terciarias, Me.publicar})
        Me.dgridSDOPublicar.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgridSDOPublicar.Location = New System.Drawing.Point(14, 11)
        Me.dgridSDOPublicar.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.dgridSDOPublicar.Name = "dgridSDOPublicar"
        Me.dgridSDOPublicar.RowHeadersWidth = 15
        Me.dgridSDOPublicar.Size = New System.Drawing.Size(935, 460)
        Me.dgridSDOPublicar.TabIndex = 6
        '
        'IDRamal
        '
        Me.IDRamal.HeaderText = "ID Ramal"
        Me.IDRamal.MinimumWidth = 6
        Me.IDRamal.Name = "IDRamal"
        Me.IDRamal.ReadOnly = True
        Me.IDRamal.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.IDRamal.Width = 60
        '
        'clave_obra
        '
        Me.clave_obra.HeaderText = "OT (4#)"
        Me.clave_obra.MinimumWidth = 6
        Me.clave_obra.Name = "clave_obra"
        Me.clave_obra.ReadOnly = True
        Me.clave_obra.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.clave_obra.Width = 50
        '
        'Ramal
        '
        Me.Ramal.HeaderText = "Ramal"
        Me.Ramal.MinimumWidth = 6
        Me.Ramal.Name = "Ramal"
        Me.Ramal.ReadOnly = True
        Me.Ramal.Width = 130
        '
        'contratista
        '
        Me.contratista.HeaderText = "Contratista"
        Me.contratista.MinimumWidth = 6
        Me.contratista.Name = "contratista"
        Me.contratista.Width = 125
        '
        'pki
        '
        DataGridViewCellStyle28.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.pki.DefaultCellStyle = DataGridViewCellStyle28
        Me.pki.HeaderText = "pk Inicial (m)"
        Me.pki.MinimumWidth = 6
        Me.pki.Name = "pki"
        Me.pki.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.pki.Width = 60
        '
        'pkf
        '
        DataGridViewCellStyle29.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.pkf.DefaultCellStyle = DataGridViewCellStyle29
        Me.pkf.HeaderText = "pk fin (m)"
        Me.pkf.MinimumWidth = 6
        Me.pkf.Name = "pkf"
        Me.pkf.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.pkf.Width = 60
        '
        'MovTerras
        '
        Me.MovTerras.HeaderText = "Mov. Terras (PPIs)"
        Me.MovTerras.MinimumWidth = 6
        Me.MovTerras.Name = "MovTerras"
        Me.MovTerras.Width = 60
        '
        'TramsTuberias
        '
        Me.TramsTuberias.HeaderText = "Colocación Tuberias (PPIs)"
        Me.TramsTuberias.MinimumWidth = 6
        Me.TramsTuberias.Name = "TramsTuberias"
        Me.TramsTuberias.Width = 60
        '
        'Hidrantes
        '
        Me.Hidrantes.HeaderText = "Hidrantes (PPIs)"
        Me.Hidrantes.MinimumWidth = 6
        Me.Hidrantes.Name = "Hidrantes"
        Me.Hidrantes.Width = 60
        '
        'arquetas
        '
        Me.arquetas.HeaderText = "Arquetas Dist. (PPIs)"
        Me.arquetas.MinimumWidth = 6
        Me.arquetas.Name = "arquetas"
        Me.arquetas.Width = 60
        '
        'Terciarias
        '
        Me.Terciarias.HeaderText = "Terciarias (PPIs)"
        Me.Terciarias.MinimumWidth = 6
        Me.Terciarias.Name = "Terciarias"
        Me.Terciarias.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Terciarias.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.Terciarias.Width = 60
        '
        'publicar
        '
        Me.publicar.HeaderText = "Publicar"
        Me.publicar.MinimumWidth = 6
        Me.publicar.Name = "publicar"
        Me.publicar.Width = 50
        '
        'frmSDOPublicar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(962, 483)
        Me.Controls.Add(Me.dgridSDOPublicar)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmSDOPublicar"
        Me.Text = "Publicar a SDO"
        CType(Me.dgridSDOPublicar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgridSDOPublicar As System.Windows.Forms.DataGridView
    Friend WithEvents IDRamal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents clave_obra As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Ramal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents contratista As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pki As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pkf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MovTerras As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents TramsTuberias As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Hidrantes As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents arquetas As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Terciarias As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents publicar As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
