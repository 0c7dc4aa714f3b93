Public Class frmCopyRight

    Private Sub frmCopyRight_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cp As Char = "©"
        ' The version is sVersion, then a dot, then sSubVersio; for example, settings "3" and "2"
        ' show "Versión 3.2". Each extra vbNewLine adds a blank line between the blocks of text.
        Dim sCopyRight As String = vbNewLine + "SIGOPRAM Versión " + My.Settings.sVersion + "." + My.Settings.sSubVersio + vbNewLine +
                                    cp + " 2008 Hidroejemplo Regadíos, S.L." + vbNewLine +
                                    "Juan Ejemplo Ruiz" + vbNewLine + vbNewLine +
                                    "Este software es propiedad exclusiva de Hidroejemplo Regadíos, S.L. (HER)" + vbNewLine +
                                    "Se otorga una licencia de uso limitada para usar el software con el propósito específico para el cual fue adquirido." + vbNewLine +
                                    "No se permite la reproducción, distribución, modificación o ingeniería inversa del software sin el permiso expreso" + vbNewLine +
                                    "por escrito por parte de de HER." + vbNewLine + vbNewLine + vbNewLine +
                                    "SIGOPRAM utiliza las siguientes bibliotecas de terceros:" + vbNewLine + vbNewLine +
        "-EPANET -Version 2.0.12" + vbNewLine +
        "(C) 1992-2016 US EPA" + vbNewLine +
        "Distributed under the Public Domain" + vbNewLine + vbNewLine +
        "-EPANETPDD - Biblioteca EPANET Modificada por Dr. Mark Morley" + vbNewLine +
        "(C) 2008-2015 Año(s) University of Exeter" + vbNewLine +
        "Distribuido bajo los términos de la licencia correspondiente" + vbNewLine + vbNewLine +
        "-LPSolve, biblioteca de programación lineal libre disponible en http://lpsolve.sourceforge.net/" + vbNewLine +
        "Copyright (C) 1997 - 2021 por Michel Berkelaar y otros contribuyentes" + vbNewLine +
        "Todos los derechos reservados."

        ' The text is built only once, on load, so settings changed while the form is open do not
        ' appear until it loads again.
        lblCopyright.Text = sCopyRight
    End Sub

    Private Sub lblCopyright_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblCopyright.Click

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Closing the form is the only way this code dismisses the notice.
        Me.Close()
    End Sub
End Class
