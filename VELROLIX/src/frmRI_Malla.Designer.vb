<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRI_Malla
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
        Me.lblParcela = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtX = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtY = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtslope = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSeparacion = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMargen = New System.Windows.Forms.TextBox()
        Me.cmdRedibujar = New System.Windows.Forms.Button()
        Me.cmdBorrar = New System.Windows.Forms.Button()
        Me.cmdConsolidar = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblParcela
        '
        Me.lblParcela.Location = New System.Drawing.Point(12, 9)
        Me.lblParcela.Name = "lblParcela"
        Me.lblParcela.Size = New System.Drawing.Size(0, 14)
        Me.lblParcela.TabIndex = 0
        Me.lblParcela.AutoSize = True
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 14)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "X"
        Me.Label1.AutoSize = True
        '
        'txtX
        '
        Me.txtX.Location = New System.Drawing.Point(110, 33)
        Me.txtX.Name = "txtX"
        Me.txtX.Size = New System.Drawing.Size(120, 20)
        Me.txtX.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 14)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Y"
        Me.Label2.AutoSize = True
        '
        'txtY
        '
        Me.txtY.Location = New System.Drawing.Point(110, 59)
        Me.txtY.Name = "txtY"
        Me.txtY.Size = New System.Drawing.Size(120, 20)
        Me.txtY.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(12, 88)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(80, 14)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Dirección (º)"
        Me.Label3.AutoSize = True
        '
        'txtslope
        '
        Me.txtslope.Location = New System.Drawing.Point(110, 85)
        Me.txtslope.Name = "txtslope"
        Me.txtslope.Size = New System.Drawing.Size(120, 20)
        Me.txtslope.TabIndex = 6
        Me.txtslope.Text = "0"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(12, 114)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(90, 14)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "Separación (m)"
        Me.Label4.AutoSize = True
        '
        'txtSeparacion
        '
        Me.txtSeparacion.Location = New System.Drawing.Point(110, 111)
        Me.txtSeparacion.Name = "txtSeparacion"
        Me.txtSeparacion.Size = New System.Drawing.Size(120, 20)
        Me.txtSeparacion.TabIndex = 8
        Me.txtSeparacion.Text = "1"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(12, 140)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(70, 14)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Margen (m)"
        Me.Label5.AutoSize = True
        '
        'txtMargen
        '
        Me.txtMargen.Location = New System.Drawing.Point(110, 137)
        Me.txtMargen.Name = "txtMargen"
        Me.txtMargen.Size = New System.Drawing.Size(120, 20)
        Me.txtMargen.TabIndex = 10
        Me.txtMargen.Text = "0.5"
        '
        'cmdRedibujar
        '
        Me.cmdRedibujar.Location = New System.Drawing.Point(12, 166)
        Me.cmdRedibujar.Name = "cmdRedibujar"
        Me.cmdRedibujar.Size = New System.Drawing.Size(70, 26)
        Me.cmdRedibujar.TabIndex = 11
        Me.cmdRedibujar.Text = "Dibujar"
        Me.cmdRedibujar.UseVisualStyleBackColor = True
        '
        'cmdBorrar
        '
        Me.cmdBorrar.Location = New System.Drawing.Point(86, 166)
        Me.cmdBorrar.Name = "cmdBorrar"
        Me.cmdBorrar.Size = New System.Drawing.Size(70, 26)
        Me.cmdBorrar.TabIndex = 12
        Me.cmdBorrar.Text = "Borrar"
        Me.cmdBorrar.UseVisualStyleBackColor = True
        '
        'cmdConsolidar
        '
        Me.cmdConsolidar.Location = New System.Drawing.Point(160, 166)
        Me.cmdConsolidar.Name = "cmdConsolidar"
        Me.cmdConsolidar.Size = New System.Drawing.Size(70, 26)
        Me.cmdConsolidar.TabIndex = 13
        Me.cmdConsolidar.Text = "Consolidar"
        Me.cmdConsolidar.UseVisualStyleBackColor = True
        '
        'frmRI_Malla
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(244, 202)
        Me.Controls.Add(Me.cmdConsolidar)
        Me.Controls.Add(Me.cmdBorrar)
        Me.Controls.Add(Me.cmdRedibujar)
        Me.Controls.Add(Me.txtMargen)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtSeparacion)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtslope)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtY)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtX)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblParcela)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmRI_Malla"
        Me.Text = "Malla de laterales"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblParcela As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtX As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtY As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtslope As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtSeparacion As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtMargen As System.Windows.Forms.TextBox
    Friend WithEvents cmdRedibujar As System.Windows.Forms.Button
    Friend WithEvents cmdBorrar As System.Windows.Forms.Button
    Friend WithEvents cmdConsolidar As System.Windows.Forms.Button
End Class
