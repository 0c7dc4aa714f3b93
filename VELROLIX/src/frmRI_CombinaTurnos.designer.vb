<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRI_CombinaTurnos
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.cmdCalcularPresiones = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdExportEPANET = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.optSectores = New System.Windows.Forms.RadioButton()
        Me.optTurnos = New System.Windows.Forms.RadioButton()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(14, 33)
        Me.DataGridView1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(835, 259)
        Me.DataGridView1.TabIndex = 0
        '
        'cmdCalcularPresiones
        '
        Me.cmdCalcularPresiones.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCalcularPresiones.Location = New System.Drawing.Point(713, 298)
        Me.cmdCalcularPresiones.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmdCalcularPresiones.Name = "cmdCalcularPresiones"
        Me.cmdCalcularPresiones.Size = New System.Drawing.Size(136, 26)
        Me.cmdCalcularPresiones.TabIndex = 1
        Me.cmdCalcularPresiones.Text = "Calcular Presiones"
        Me.cmdCalcularPresiones.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(13, 298)
        Me.cmdSave.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(136, 26)
        Me.cmdSave.TabIndex = 2
        Me.cmdSave.Text = "Guardar Programas"
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdExportEPANET
        '
        Me.cmdExportEPANET.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportEPANET.Location = New System.Drawing.Point(569, 298)
        Me.cmdExportEPANET.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmdExportEPANET.Name = "cmdExportEPANET"
        Me.cmdExportEPANET.Size = New System.Drawing.Size(136, 26)
        Me.cmdExportEPANET.TabIndex = 3
        Me.cmdExportEPANET.Text = "Exportar EPANET"
        Me.cmdExportEPANET.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(426, 298)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(136, 26)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Guardar Escenario"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'optSectores
        '
        Me.optSectores.AutoSize = True
        Me.optSectores.Checked = True
        Me.optSectores.Location = New System.Drawing.Point(14, 9)
        Me.optSectores.Name = "optSectores"
        Me.optSectores.Size = New System.Drawing.Size(69, 18)
        Me.optSectores.TabIndex = 5
        Me.optSectores.TabStop = True
        Me.optSectores.Text = "Sectores"
        Me.optSectores.UseVisualStyleBackColor = True
        '
        'optTurnos
        '
        Me.optTurnos.AutoSize = True
        Me.optTurnos.Location = New System.Drawing.Point(197, 9)
        Me.optTurnos.Name = "optTurnos"
        Me.optTurnos.Size = New System.Drawing.Size(59, 18)
        Me.optTurnos.TabIndex = 6
        Me.optTurnos.Text = "Turnos"
        Me.optTurnos.UseVisualStyleBackColor = True
        '
        'frmRI_CombinaTurnos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(862, 338)
        Me.Controls.Add(Me.optTurnos)
        Me.Controls.Add(Me.optSectores)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.cmdExportEPANET)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdCalcularPresiones)
        Me.Controls.Add(Me.DataGridView1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Margin = New System.Windows.Forms.Padding(2, 3, 2, 3)
        Me.Name = "frmRI_CombinaTurnos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Combinar Sectores/Turnos"
        Me.TopMost = True
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cmdCalcularPresiones As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdExportEPANET As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents optSectores As System.Windows.Forms.RadioButton
    Friend WithEvents optTurnos As System.Windows.Forms.RadioButton
End Class
