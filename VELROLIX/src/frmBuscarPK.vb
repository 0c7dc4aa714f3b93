' A form for choosing a branch of the current network and a PK distance, which it passes with the
' loaded project to BuscarPK. On load and on each network change event, it rebuilds the project,
' refreshes the branch table and rebinds the combo. It sets the application culture to a decimal
' comma so typed PKs parse. Closing removes the event handler and clears the global form
' reference.
Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

Public Class frmBuscarPK
    ''' <summary>
    ''' Set by the caller before Load, which reads it; replaced by the network-change event.
    ''' </summary>
    Public m_sRed As String
    Private m_oProjecte As cProjecte
    Private m_gEvent As cGlobalEvents
    Private Sub frmBuscarPK_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ControlBox = True

        ' A shared event, so the handler must be removed in FormClosed or the closed form stays
        ' referenced and keeps reloading.
        AddHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        Dim myFormatInfo As System.Globalization.CultureInfo = CType(System.Windows.Forms.Application.CurrentCulture.Clone, Globalization.CultureInfo)

        myFormatInfo.NumberFormat.NumberDecimalSeparator = ","
        myFormatInfo.NumberFormat.NumberGroupSeparator = "."
        ' This replaces the culture for the whole application, not just this form; IsNumeric and
        ' CDbl then read "12,5" as 12.5.
        System.Windows.Forms.Application.CurrentCulture = myFormatInfo

        g_oRegional.UpdateControlText("", Me)

        Dim aLista As List(Of cTab_Ramals) = ReadTabRamals(m_sRed)

        cbxRamals.DataSource = aLista

    End Sub
    Private Sub CambiaRedEventFired(sender As Object, typ As String, msg As String)
        ' The typ argument carries the new network name.
        m_sRed = typ

        Dim aLista As List(Of cTab_Ramals) = ReadTabRamals(m_sRed)

        cbxRamals.DataSource = aLista

    End Sub
    Private Function ReadTabRamals(m_sRed As String) As List(Of cTab_Ramals)
        ' Rebuilt on every call, so searches use the network loaded last.
        m_oProjecte = New cProjecte(g_oGlobals.sConnString, m_sRed, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)

        ' The branch table is updated from the project before it is read, so the combo shows the
        ' current branches.
        g_oGlobalsArcGis.ActualizaTab_Ramales(m_oProjecte)
        Dim oRamalesTable As New cTab_Ramals(g_oGlobals.sConnString)
        Dim oRamalesList As List(Of cTab_Ramals) = oRamalesTable.GetListOfRamlas(m_sRed)
        oRamalesTable.Dispose()

        Return oRamalesList

    End Function
    Private Sub frmBuscarPK_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed

        ' Clearing the global reference after disposing lets the next opening create a fresh form.
        theBuscarPKForm.Dispose()
        g_App.Visible = True
        theBuscarPKForm = Nothing
        RemoveHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired

    End Sub

    Private Sub cmdBuscar_Click(sender As Object, e As EventArgs) Handles cmdBuscar.Click
        Dim oRamal As cTab_Ramals = cbxRamals.SelectedItem
        ' Missing selection or a non-numeric PK ends the click silently.
        If oRamal Is Nothing OrElse Not IsNumeric(txtPK.Text) Then Exit Sub
        Dim iRamal As Integer = oRamal.IDRamal
        Dim iPK As Double = CDbl(txtPK.Text)

        g_oGlobalsArcGis.BuscarPK(m_oProjecte, oRamal, iPK)

    End Sub

    Private Sub txtPK_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPK.KeyPress
        ' KeyPress sees the text before the key lands, so TextChanged sets the final button state;
        ' "." becomes "," to match the culture set in Load.
        e.Handled = TrapKey(Asc(e.KeyChar), True)
        If e.KeyChar = "." Then e.KeyChar = ","c

        If IsNumeric(txtPK.Text) Then
            cmdBuscar.Enabled = True
        Else
            cmdBuscar.Enabled = False
        End If
    End Sub

    Private Sub cbxRamals_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbxRamals.SelectedIndexChanged

    End Sub

    Private Sub txtPK_TextChanged(sender As Object, e As EventArgs) Handles txtPK.TextChanged
        cmdBuscar.Enabled = IsNumeric(txtPK.Text)
    End Sub

    Private Sub txtPK_KeyUp(sender As Object, e As KeyEventArgs) Handles txtPK.KeyUp
        ' Key code 13 is Enter, which repeats the button's search only while the button is
        ' enabled.
        If e.KeyCode = 13 Then
            If cmdBuscar.Enabled = True Then

                Dim oRamal As cTab_Ramals = cbxRamals.SelectedItem
                If oRamal Is Nothing OrElse Not IsNumeric(txtPK.Text) Then Exit Sub
                Dim iRamal As Integer = oRamal.IDRamal
                Dim iPK As Double = CDbl(txtPK.Text)

                g_oGlobalsArcGis.BuscarPK(m_oProjecte, oRamal, iPK)

            End If
        End If
    End Sub
End Class
