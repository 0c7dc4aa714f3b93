' Loads the profile configuration values held in oTab_PerfilConfig into the form's text boxes, and
' filters keystrokes in three numeric boxes. updateform reads every value through one With block,
' so oTab_PerfilConfig must be set before it runs. Option Compare Text makes string comparisons in
' this file ignore case.
Option Compare Text

Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values flow one way only, from the configuration object to the controls; edits made in the
    ''' boxes are not written back here.
    ''' </summary>
    Private Sub updateform()

        'inicializar formularios
        With oTab_PerfilConfig
            'BoxConfiguracion
            Me.txtZMin.Text = .ProfTubMin
            Me.txtZmax.Text = .ProfTubMax
            Me.txtAnguloVentosas.Text = .dAngVentosas
            Me.txtRadioVentosa.Text = .dLRadioVentosa

            Me.txtDIntReduccionQ.Text = .DIntReduccionQ
            Me.txtFCaudal.Text = .FReduccionCaudal
            Me.txtdMinDesagues.Text = .DistMinDesagues

            'TabDibuix
            Me.txtFactorEjeY.Text = .FactorY
            Me.txtZAxisL.Text = .ZAxisLengthMax
            Me.txtdistanciaTitulosBarra.Text = .dDistaciaTitulosBarras
            'BoxTitoltes
            Me.txtBoxTubH.Text = .BoxTuberiasH
            Me.txtBoxRecobreH.Text = .BoxRecobrimentoH
            Me.txtBoxQH.Text = .BoxCaualesH
            Me.txtDistanciaGuitarraPerfil.Text = .dGapGuitarraEjeX
            Me.txtBoxAlturaEscavacion.Text = .BoxEscavacionH
            Me.txtBoxPendienteH.Text = .BoxPendientesH

            Me.txtBoxBazeZanjaH.Text = .BoxBaseRasaH
            Me.txtBoxZH.Text = .BoxTerrenoH

            Me.txtSeparaV.Text = .SeparaVPerfils
            Me.txtSeparaH.Text = .SeparaHHojas

            Me.txtYOrigenPerfil.Text = .PlotOrigenTotsPerfilsy
            Me.txtXOrigenPerfil.Text = .PlotOrigenTotsPerfilsX

            'txtMDT
            Me.txtMDT.Text = .sMDT
            'TextDeltaPKBox
            Me.txtdeltaPKBox.Text = .deltaPksBox

        End With


    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles txtAnguloVentosas.TextChanged

    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click

    End Sub

    Private Sub Label4_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' One handler serves txtZmax, txtZMin and txtAnguloVentosas, so a change here affects all
    ''' three boxes.
    ''' </summary>
    Private Sub txtZmax_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtZmax.KeyPress, txtZMin.KeyPress, txtAnguloVentosas.KeyPress


        ' Setting Handled to True discards the keystroke, so TrapKey's result decides whether the
        ' character reaches the box.
        e.Handled = TrapKey(Asc(e.KeyChar), True)
        'canviem punt per coma
        If e.KeyChar = "." Then e.KeyChar = ","
    End Sub
End Class
