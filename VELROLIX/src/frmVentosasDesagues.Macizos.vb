' Sizes the vertical thrust blocks of the branches picked in the list box from the numeric
' parameters typed into the form. The handler loads every block of the current network, rebuilds
' each selected branch's pipe profile and computes its blocks' slopes from it. It then loads the
' project's pipe and block tables, sizes the blocks and saves them through the shared ArcGIS
' helper. A plain property class for one exported row ends the file.
Option Compare Text

Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry

Imports System.Globalization

Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    Private Sub Button3_Click_1(sender As Object, e As EventArgs) Handles Button3.Click
        ' The thread culture is given a comma decimal separator, and each text box has "."
        ' replaced by "," before the implicit conversion to Double. This way "2.5" and "2,5" both
        ' become 2.5.
        Dim oCultureInfo = CType(System.Windows.Forms.Application.CurrentCulture.Clone(), System.Globalization.CultureInfo)
        oCultureInfo.NumberFormat.NumberDecimalSeparator = ","
        oCultureInfo.NumberFormat.NumberGroupSeparator = "."
        System.Threading.Thread.CurrentThread.CurrentCulture = oCultureInfo

        Dim dDensidadTerreno As Double
        Dim dCoeficienteSeguridad As Double
        Dim iTipoTub As Integer

        Dim dMargenPresion As Double

        ' The type code 1 or 2 is only passed on to DimensionaMacizoV.
        If optPEst.Checked Then
            iTipoTub = 1
        Else
            iTipoTub = 2
        End If

        Try
            ' Text that is not numeric throws here, and nothing is computed or saved.
            dDensidadTerreno = Replace(txtDensidad.Text, ".", ",")
            dCoeficienteSeguridad = Replace(txtCoefSegur.Text, ".", ",")
            dMargenPresion = Replace(txtMargeP.Text, ".", ",")

            Dim oMacizos As New cMacizosV(g_oGlobals.sGeoPath)
            ' The same block objects are changed in both loops and then saved, so this list
            ' carries all results.
            Dim bListTotalAdd As List(Of cMacizosV) = oMacizos.GetListOfMacizosV(m_oProjecte.sRED)

            Dim dRadioVentosa As Double = Replace(txtRadioVentosa.Text, ".", ",")
            Dim sSelRED As String = m_oProjecte.sRED

            Dim ooPerfilL As New cPerfilesL(m_oProjecte)
            For Each oRam As cTab_Ramals In lstRamales.SelectedItems
                Dim iIDRamal As Integer = oRam.IDRamal
                ' The shared profile object is reloaded for each branch before that branch's
                ' slopes are computed.
                ooPerfilL.GetPerfilTuberiaFromFeature(iIDRamal, sSelRED, True)

                Dim listPiq As New List(Of cMacizosV)
                'Seleccionamos los macizos que pertenecen al ramal
                listPiq.AddRange(bListTotalAdd.FindAll(Function(F) F.IDRamal = iIDRamal))

                ' Each block of the branch gets the profile, the list of its branch's blocks and
                ' the vent radius.
                For Each oPiq As cMacizosV In bListTotalAdd.FindAll(Function(F) F.IDRamal = iIDRamal)
                    oPiq.CalculaPendientes(ooPerfilL, listPiq, dRadioVentosa)
                Next
            Next

            m_oProjecte.Get_ListTabTuberias()
            m_oProjecte.GetTab_MacizosList()

            ' This loop covers the blocks of the selected branches, whose slopes were computed
            ' above. The tables must be loaded before it runs.
            Dim lRamalesSel As List(Of cTab_Ramals) = lstRamales.SelectedItems.Cast(Of cTab_Ramals).ToList
            ' A block is sized when its IDRamal matches any selected branch; with no selection the
            ' loop does nothing.
            For Each oMac As cMacizosV In bListTotalAdd.FindAll(Function(F) lRamalesSel.Exists(Function(R) R.IDRamal = F.IDRamal))
                oMac.DimensionaMacizoV(m_oProjecte.lArcos, m_oProjecte.lTab_Tuberias, m_oProjecte.lTab_Macizos, dDensidadTerreno, dCoeficienteSeguridad, dMargenPresion, iTipoTub)
            Next


            ' Only the selected branches are saved; the blocks of the others keep their stored values.
            g_oGlobalsArcGis.SaveMacizosV(bListTotalAdd, m_oProjecte.sRED, lRamalesSel, True)
            MsgBox("Dimensionamiento de macizos verticales concluido", MsgBoxStyle.Information, "SIGOPRAM")

        Catch ex As Exception
            ' The exception detail is discarded, and only a generic message is shown.
            MsgBox("Error al dimensionar macizos verticales", MsgBoxStyle.Exclamation, "SIGOPRAM")
        End Try
    End Sub

    Private Sub txtCoefSegur_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs)

    End Sub
End Class

''' <summary>
''' A row of plain values with no logic: branch, pk, arc, coordinates, terrain and pipe heights, and
''' element.
''' </summary>
Public Class cExportExcelLine
    Public Property IDRamal As String
    Public Property pk As Double
    Public Property IDArc As String
    Public Property X As Double
    Public Property Y As Double
    Public Property MDT_Z As Double
    Public Property MDT_Zmin As Double
    Public Property MDT_ZMax As Double
    Public Property Tub_Z As Double
    Public Property Elemento As String

End Class
