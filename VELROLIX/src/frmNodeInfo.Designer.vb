<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmNodeInfo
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
        Me.chkAt = New System.Windows.Forms.CheckBox()
        Me.chkPer = New System.Windows.Forms.CheckBox()
        Me.lblPerfil = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'chkAt
        '
        Me.chkAt.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkAt.Checked = True
        Me.chkAt.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAt.Location = New System.Drawing.Point(12, 12)
        Me.chkAt.Name = "chkAt"
        Me.chkAt.Size = New System.Drawing.Size(100, 26)
        Me.chkAt.TabIndex = 0
        Me.chkAt.Text = "Información"
        Me.chkAt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkAt.UseVisualStyleBackColor = True
        '
        'chkPer
        '
        Me.chkPer.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkPer.Location = New System.Drawing.Point(118, 12)
        Me.chkPer.Name = "chkPer"
        Me.chkPer.Size = New System.Drawing.Size(100, 26)
        Me.chkPer.TabIndex = 1
        Me.chkPer.Text = "Perfil"
        Me.chkPer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkPer.UseVisualStyleBackColor = True
        '
        'lblPerfil
        '
        Me.lblPerfil.AutoSize = True
        Me.lblPerfil.Location = New System.Drawing.Point(12, 46)
        Me.lblPerfil.Name = "lblPerfil"
        Me.lblPerfil.Size = New System.Drawing.Size(0, 14)
        Me.lblPerfil.TabIndex = 2
        '
        'frmNodeInfo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(230, 70)
        Me.Controls.Add(Me.lblPerfil)
        Me.Controls.Add(Me.chkPer)
        Me.Controls.Add(Me.chkAt)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "frmNodeInfo"
        Me.Text = "Información"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents chkAt As System.Windows.Forms.CheckBox
    Friend WithEvents chkPer As System.Windows.Forms.CheckBox
    Friend WithEvents lblPerfil As System.Windows.Forms.Label
End Class
