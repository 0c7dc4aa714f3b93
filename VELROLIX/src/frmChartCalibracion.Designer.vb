<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChartCalibracion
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
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series
        Me.MSChart = New System.Windows.Forms.DataVisualization.Charting.Chart
        CType(Me.MSChart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MSChart
        '
        Me.MSChart.BackColor = System.Drawing.SystemColors.Control
        ChartArea1.AlignmentOrientation = System.Windows.Forms.DataVisualization.Charting.AreaAlignmentOrientations.Horizontal
        ChartArea1.AxisX.IsLabelAutoFit = False
        ChartArea1.AxisX.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisX.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisX.Maximum = 1.0!
        ChartArea1.AxisX.Minimum = 0.0!
        ChartArea1.AxisX.Title = "Interación positiva"
        ChartArea1.AxisX2.Enabled = System.Windows.Forms.DataVisualization.Charting.AxisEnabled.[False]
        ChartArea1.AxisX2.Interval = 0.2
        ChartArea1.AxisX2.IsLabelAutoFit = False
        ChartArea1.AxisX2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisX2.MinorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY.IsLabelAutoFit = False
        ChartArea1.AxisY.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisY.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY.Maximum = 1.0!
        ChartArea1.AxisY.Minimum = 0.0!
        ChartArea1.AxisY.MinorGrid.Enabled = True
        ChartArea1.AxisY.MinorGrid.LineColor = System.Drawing.SystemColors.Control
        ChartArea1.AxisY.Title = "Média del cuadrado de las desviaciones (m)"
        ChartArea1.AxisY2.IsLabelAutoFit = False
        ChartArea1.AxisY2.LabelAutoFitMaxFontSize = 8
        ChartArea1.AxisY2.LabelStyle.Font = New System.Drawing.Font("Arial", 8.0!)
        ChartArea1.AxisY2.MajorGrid.LineColor = System.Drawing.SystemColors.ButtonShadow
        ChartArea1.AxisY2.Title = "Fallos"
        ChartArea1.Name = "ChartAreaGeneral"
        Me.MSChart.ChartAreas.Add(ChartArea1)
        Me.MSChart.Cursor = System.Windows.Forms.Cursors.Cross
        Me.MSChart.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MSChart.Location = New System.Drawing.Point(0, 0)
        Me.MSChart.Name = "MSChart"
        Me.MSChart.Palette = System.Windows.Forms.DataVisualization.Charting.ChartColorPalette.None
        Me.MSChart.PaletteCustomColors = New System.Drawing.Color() {System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer)), System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer)), System.Drawing.Color.LightCoral, System.Drawing.Color.Red, System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))}
        Series1.ChartArea = "ChartAreaGeneral"
        Series1.ChartType = System.Windows.Forms.DataVisualization.Charting.SeriesChartType.FastPoint
        Series1.Font = New System.Drawing.Font("Arial", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Series1.MarkerColor = System.Drawing.Color.Blue
        Series1.MarkerSize = 1
        Series1.Name = "Residuo"
        Series1.XValueType = System.Windows.Forms.DataVisualization.Charting.ChartValueType.Int64
        Me.MSChart.Series.Add(Series1)
        Me.MSChart.Size = New System.Drawing.Size(767, 320)
        Me.MSChart.TabIndex = 43
        Me.MSChart.Text = "Chart1"
        '
        'frmChartCalibracion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(767, 320)
        Me.Controls.Add(Me.MSChart)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Name = "frmChartCalibracion"
        Me.Text = "Calibración"
        CType(Me.MSChart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MSChart As System.Windows.Forms.DataVisualization.Charting.Chart
End Class
