<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSetRadioCurvatura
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.lblRMin = New System.Windows.Forms.Label()
        Me.lblRMax = New System.Windows.Forms.Label()
        Me.lblR = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(41, 56)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(77, 20)
        Me.TextBox1.TabIndex = 0
        '
        'cmdOK
        '
        Me.cmdOK.Location = New System.Drawing.Point(10, 85)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.Size = New System.Drawing.Size(108, 26)
        Me.cmdOK.TabIndex = 1
        Me.cmdOK.Text = "OK"
        Me.cmdOK.UseVisualStyleBackColor = True
        '
        'lblRMin
        '
        Me.lblRMin.AutoSize = True
        Me.lblRMin.Location = New System.Drawing.Point(9, 9)
        Me.lblRMin.Name = "lblRMin"
        Me.lblRMin.Size = New System.Drawing.Size(42, 14)
        Me.lblRMin.TabIndex = 2
        Me.lblRMin.Text = "RMin = "
        '
        'lblRMax
        '
        Me.lblRMax.AutoSize = True
        Me.lblRMax.Location = New System.Drawing.Point(9, 34)
        Me.lblRMax.Name = "lblRMax"
        Me.lblRMax.Size = New System.Drawing.Size(46, 14)
        Me.lblRMax.TabIndex = 3
        Me.lblRMax.Text = "RMax = "
        '
        'lblR
        '
        Me.lblR.AutoSize = True
        Me.lblR.Location = New System.Drawing.Point(9, 59)
        Me.lblR.Name = "lblR"
        Me.lblR.Size = New System.Drawing.Size(26, 14)
        Me.lblR.TabIndex = 4
        Me.lblR.Text = "R = "
        '
        'frmSetRadioCurvatura
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(130, 123)
        Me.Controls.Add(Me.lblR)
        Me.Controls.Add(Me.lblRMax)
        Me.Controls.Add(Me.lblRMin)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.TextBox1)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmSetRadioCurvatura"
        Me.Text = "Radio de Curvatura"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents cmdOK As Button
    Friend WithEvents lblRMin As Label
    Friend WithEvents lblRMax As Label
    Friend WithEvents lblR As Label
End Class
