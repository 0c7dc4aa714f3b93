<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPassword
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
        Me.txtOLDPW = New System.Windows.Forms.TextBox()
        Me.cmdSetPW = New System.Windows.Forms.Button()
        Me.txtNewPW1 = New System.Windows.Forms.TextBox()
        Me.txtNewPW2 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkVerPW = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txtOLDPW
        '
        Me.txtOLDPW.Location = New System.Drawing.Point(11, 26)
        Me.txtOLDPW.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtOLDPW.Name = "txtOLDPW"
        Me.txtOLDPW.Size = New System.Drawing.Size(198, 20)
        Me.txtOLDPW.TabIndex = 0
        '
        'cmdSetPW
        '
        Me.cmdSetPW.Location = New System.Drawing.Point(135, 146)
        Me.cmdSetPW.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.cmdSetPW.Name = "cmdSetPW"
        Me.cmdSetPW.Size = New System.Drawing.Size(74, 32)
        Me.cmdSetPW.TabIndex = 1
        Me.cmdSetPW.Text = "OK"
        Me.cmdSetPW.UseVisualStyleBackColor = True
        '
        'txtNewPW1
        '
        Me.txtNewPW1.Location = New System.Drawing.Point(12, 78)
        Me.txtNewPW1.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtNewPW1.Name = "txtNewPW1"
        Me.txtNewPW1.Size = New System.Drawing.Size(197, 20)
        Me.txtNewPW1.TabIndex = 2
        '
        'txtNewPW2
        '
        Me.txtNewPW2.Location = New System.Drawing.Point(12, 120)
        Me.txtNewPW2.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.txtNewPW2.Name = "txtNewPW2"
        Me.txtNewPW2.Size = New System.Drawing.Size(197, 20)
        Me.txtNewPW2.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 14)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Contraseña actual"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 61)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(188, 14)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Nueva contraseña (min 4 caracteres)"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 103)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(132, 14)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Repetir contraseña nueva"
        '
        'chkVerPW
        '
        Me.chkVerPW.AutoSize = True
        Me.chkVerPW.Location = New System.Drawing.Point(15, 146)
        Me.chkVerPW.Name = "chkVerPW"
        Me.chkVerPW.Size = New System.Drawing.Size(43, 18)
        Me.chkVerPW.TabIndex = 7
        Me.chkVerPW.Text = "Ver"
        Me.chkVerPW.UseVisualStyleBackColor = True
        '
        'frmPassword
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(217, 190)
        Me.Controls.Add(Me.chkVerPW)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtNewPW2)
        Me.Controls.Add(Me.txtNewPW1)
        Me.Controls.Add(Me.cmdSetPW)
        Me.Controls.Add(Me.txtOLDPW)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmPassword"
        Me.Text = "Definir contraseña licencia flotante"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtOLDPW As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPW1 As System.Windows.Forms.TextBox
    Friend WithEvents txtNewPW2 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Private WithEvents cmdSetPW As System.Windows.Forms.Button
    Friend WithEvents chkVerPW As System.Windows.Forms.CheckBox
End Class
