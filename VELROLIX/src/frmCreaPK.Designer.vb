<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCreaPK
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
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cbxRed = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtIntervalo = New System.Windows.Forms.TextBox()
        Me.chkBorrar = New System.Windows.Forms.CheckBox()
        Me.cmdCrear = New System.Windows.Forms.Button()
        Me.cmdCerrar = New System.Windows.Forms.Button()
        Me.lblEstado = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(27, 14)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Red"
        '
        'cbxRed
        '
        Me.cbxRed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbxRed.FormattingEnabled = True
        Me.cbxRed.Location = New System.Drawing.Point(110, 12)
        Me.cbxRed.Name = "cbxRed"
        Me.cbxRed.Size = New System.Drawing.Size(180, 22)
        Me.cbxRed.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 14)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Intervalo (m)"
        '
        'txtIntervalo
        '
        Me.txtIntervalo.Location = New System.Drawing.Point(110, 41)
        Me.txtIntervalo.Name = "txtIntervalo"
        Me.txtIntervalo.Size = New System.Drawing.Size(80, 20)
        Me.txtIntervalo.TabIndex = 3
        Me.txtIntervalo.Text = "100"
        '
        'chkBorrar
        '
        Me.chkBorrar.AutoSize = True
        Me.chkBorrar.Checked = True
        Me.chkBorrar.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkBorrar.Location = New System.Drawing.Point(15, 70)
        Me.chkBorrar.Name = "chkBorrar"
        Me.chkBorrar.Size = New System.Drawing.Size(200, 18)
        Me.chkBorrar.TabIndex = 4
        Me.chkBorrar.Text = "Borrar los Pks existentes de la red"
        Me.chkBorrar.UseVisualStyleBackColor = True
        '
        'cmdCrear
        '
        Me.cmdCrear.Location = New System.Drawing.Point(134, 96)
        Me.cmdCrear.Name = "cmdCrear"
        Me.cmdCrear.Size = New System.Drawing.Size(75, 26)
        Me.cmdCrear.TabIndex = 5
        Me.cmdCrear.Text = "Crear"
        Me.cmdCrear.UseVisualStyleBackColor = True
        '
        'cmdCerrar
        '
        Me.cmdCerrar.Location = New System.Drawing.Point(215, 96)
        Me.cmdCerrar.Name = "cmdCerrar"
        Me.cmdCerrar.Size = New System.Drawing.Size(75, 26)
        Me.cmdCerrar.TabIndex = 6
        Me.cmdCerrar.Text = "Cerrar"
        Me.cmdCerrar.UseVisualStyleBackColor = True
        '
        'lblEstado
        '
        Me.lblEstado.AutoSize = True
        Me.lblEstado.Location = New System.Drawing.Point(12, 130)
        Me.lblEstado.Name = "lblEstado"
        Me.lblEstado.Size = New System.Drawing.Size(0, 14)
        Me.lblEstado.TabIndex = 7
        '
        'frmCreaPK
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(302, 152)
        Me.Controls.Add(Me.lblEstado)
        Me.Controls.Add(Me.cmdCerrar)
        Me.Controls.Add(Me.cmdCrear)
        Me.Controls.Add(Me.chkBorrar)
        Me.Controls.Add(Me.txtIntervalo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cbxRed)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCreaPK"
        Me.Text = "Crea capa de Pks"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbxRed As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtIntervalo As System.Windows.Forms.TextBox
    Friend WithEvents chkBorrar As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCrear As System.Windows.Forms.Button
    Friend WithEvents cmdCerrar As System.Windows.Forms.Button
    Friend WithEvents lblEstado As System.Windows.Forms.Label
End Class
