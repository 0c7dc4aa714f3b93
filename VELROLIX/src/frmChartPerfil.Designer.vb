<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChartPerfil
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Me.MSChartPerfil = New System.Windows.Forms.DataVisualization.Charting.Chart()
        Me.lblPerfil = New System.Windows.Forms.Label()
        CType(Me.MSChartPerfil, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MSChartPerfil
        '
        Me.MSChartPerfil.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        ChartArea1.Name = "ChartArea1"
        ChartArea1.AxisX.Title = "Distancia (m)"
        ChartArea1.AxisY.Title = "Cota (m)"
        Me.MSChartPerfil.ChartAreas.Add(ChartArea1)
        Legend1.Name = "Legend1"
        Me.MSChartPerfil.Legends.Add(Legend1)
        Me.MSChartPerfil.Location = New System.Drawing.Point(12, 30)
        Me.MSChartPerfil.Name = "MSChartPerfil"
        Me.MSChartPerfil.Size = New System.Drawing.Size(660, 380)
        Me.MSChartPerfil.TabIndex = 0
        '
        'lblPerfil
        '
        Me.lblPerfil.AutoSize = True
        Me.lblPerfil.Location = New System.Drawing.Point(12, 9)
        Me.lblPerfil.Name = "lblPerfil"
        Me.lblPerfil.Size = New System.Drawing.Size(0, 14)
        Me.lblPerfil.TabIndex = 1
        '
        'frmChartPerfil
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 422)
        Me.Controls.Add(Me.lblPerfil)
        Me.Controls.Add(Me.MSChartPerfil)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "frmChartPerfil"
        Me.Text = "Perfil"
        CType(Me.MSChartPerfil, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MSChartPerfil As System.Windows.Forms.DataVisualization.Charting.Chart
    Friend WithEvents lblPerfil As System.Windows.Forms.Label
End Class
