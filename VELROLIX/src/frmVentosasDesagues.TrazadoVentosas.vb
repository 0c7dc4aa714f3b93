' Reads profile settings from the form, traces pipe profiles, places and sizes air valves and
' drains for the branches selected in lstRamales, and writes the results as line and point
' features in the geodatabase at g_oGlobals.sGeoPath. Each action loads one branch at a time into
' a cPerfilesL built from m_oProjecte, computes on it, and then replaces that branch's features.
' Replacement happens in two steps: an update cursor deletes the features that match the branch
' and network, then an insert cursor adds the new ones. Project tables are refreshed with
' Get_ListTabTuberias and Get_ListTabVentosas before flows are computed. Option Compare Text makes
' the string comparisons in this file case-insensitive.
Option Compare Text

Imports ESRI.ArcGIS
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.SystemUI

Imports System
Imports System.Text
Imports System.Math
Imports System.Collections.Generic
Imports System.IO
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every setting from the form controls into the configuration object. CDbl follows the
    ''' current thread culture. An empty or non-numeric box throws here, and any fields assigned
    ''' before that box keep their new values.
    ''' </summary>
    Private Sub ActualizaPerfilConfig(oTab_PerfilConfig As cTab_PerfilesConfig)

        oTab_PerfilConfig.ProfTubMin = CDbl(txtZMin.Text)
        oTab_PerfilConfig.ProfTubMax = CDbl(txtZmax.Text)
        oTab_PerfilConfig.dAngVentosas = CDbl(txtAnguloVentosas.Text)
        oTab_PerfilConfig.BoxTuberiasH = CDbl(txtBoxTubH.Text)
        oTab_PerfilConfig.BoxCaualesH = CDbl(txtBoxQH.Text)
        oTab_PerfilConfig.BoxPendientesH = CDbl(txtBoxPendienteH.Text)
        oTab_PerfilConfig.BoxTerrenoH = CDbl(txtBoxZH.Text)
        oTab_PerfilConfig.BoxBaseRasaH = CDbl(txtBoxBazeZanjaH.Text)
        oTab_PerfilConfig.BoxEscavacionH = CDbl(txtBoxAlturaEscavacion.Text)
        oTab_PerfilConfig.BoxRecobrimentoH = CDbl(txtBoxRecobreH.Text)
        oTab_PerfilConfig.dGapGuitarraEjeX = CDbl(txtDistanciaGuitarraPerfil.Text)
        oTab_PerfilConfig.dDistaciaTitulosBarras = CDbl(txtdistanciaTitulosBarra.Text)
        oTab_PerfilConfig.dLRadioVentosa = CDbl(txtRadioVentosa.Text)
        oTab_PerfilConfig.PlotOrigenTotsPerfilsX = CDbl(txtXOrigenPerfil.Text)
        oTab_PerfilConfig.PlotOrigenTotsPerfilsy = CDbl(txtYOrigenPerfil.Text)
        oTab_PerfilConfig.SeparaVPerfils = CDbl(txtSeparaV.Text)
        oTab_PerfilConfig.SeparaHHojas = CDbl(txtSeparaH.Text)
        oTab_PerfilConfig.FactorY = CDbl(txtFactorEjeY.Text)
        oTab_PerfilConfig.divideHojas = chkSeparaHojas.Checked

        oTab_PerfilConfig.ZAxisLengthMax = CDbl(txtZAxisL.Text)
        ' The axis tick multiples are fixed at 10 and 50 and are not read from any control.
        oTab_PerfilConfig.ZAxisMinorMultiples = 10
        oTab_PerfilConfig.ZAxisMajorMultiples = 50
        oTab_PerfilConfig.LongitudHojaPK = CDbl(txtPKPorHoja.Text)

        oTab_PerfilConfig.DIntReduccionQ = CDbl(txtDIntReduccionQ.Text)
        oTab_PerfilConfig.FReduccionCaudal = CDbl(txtFCaudal.Text)

        oTab_PerfilConfig.DistMinDesagues = CDbl(txtdMinDesagues.Text)

        ' These two limits are set to -99 and are not taken from any control.
        oTab_PerfilConfig.DistMinVentosas = -99
        oTab_PerfilConfig.TubPendienteMin = -99

        oTab_PerfilConfig.sMDT = txtMDT.Text

        oTab_PerfilConfig.deltaPksBox = CDbl(txtdeltaPKBox.Text)

        ' An empty path falls back to the global ground model in g_oGlobalsArcGis. In VB,
        ' comparing a Nothing string with "" gives True, so both tests cover the unset case even
        ' though Or evaluates both sides. Otherwise the raster dataset is opened by path and its
        ' default raster is used.
        If oTab_PerfilConfig.sMDT Is Nothing Or oTab_PerfilConfig.sMDT = "" Then
            oTab_PerfilConfig.oMDT_ = g_oGlobalsArcGis.oMDT
        Else
            Dim pRasterDataset As IRasterDataset
            pRasterDataset = g_oGlobalsArcGis.GetRasterDataset(oTab_PerfilConfig.sMDT)
            oTab_PerfilConfig.oMDT_ = pRasterDataset.CreateDefaultRaster
        End If

    End Sub
    ''' <summary>
    ''' Writes the export lines as semicolon-separated text with one header row and one row per
    ''' cExportExcelLine, in header order. Values are joined with &amp;, so numbers are formatted by
    ''' the thread culture; with the comma-decimal culture set by the placement and sizing handlers,
    ''' decimals do not clash with the ";" separator.
    ''' </summary>
    Public Sub ExportToFile(ByVal lExcelLines As List(Of cExportExcelLine), ByVal ExportFile As String, ByVal OpenFile As Boolean)

        ' -------------------------------------------------
        ' Parametros
        ' -------------------------------------------------

        Dim oFs As FileStream
        Dim line As String

        ' File.Create creates or empties the file, and closing the stream at once frees the handle
        ' so WriteLineInFile can open the same path.
        oFs = System.IO.File.Create(ExportFile)
        Dim sb As New StringBuilder
        oFs.Close()

        ' The header columns follow the same order as the values joined on the next lines.
        sb.AppendLine("ID_Ramal;Pk;IDArc;X;Y;MDT_Z;MDT_ZMin;MDT_ZMax; TUB_Z;Elemento")
        For Each oLine As cExportExcelLine In lExcelLines
            With oLine
                line = .IDRamal & ";" & .pk & ";" & .IDArc & ";" & .X & ";" & .Y & ";" & .MDT_Z & ";" & .MDT_Zmin & ";" & .MDT_ZMax & ";" & .Tub_Z & ";" & .Elemento
                sb.AppendLine(line)
            End With
        Next oLine

        ModGenerals.WriteLineInFile(ExportFile, sb.ToString, "ASCII")
        ' Process.Start opens the file with the application the shell associates with its
        ' extension.
        If OpenFile Then Process.Start(ExportFile)

    End Sub

    Private Sub txtDL_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub CheckBox1_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub chkTrazarTuberia_CheckedChanged(sender As Object, e As EventArgs) Handles chkTrazarTuberia.CheckedChanged

        ' The pipe-tracing options in GroupBox1 are usable only while chkTrazarTuberia is checked;
        ' this also reacts when optEncajaSI changes that box.
        GroupBox1.Enabled = chkTrazarTuberia.Checked

    End Sub

    Private Sub chkUbicaVentosasDesagues_CheckedChanged(sender As Object, e As EventArgs) Handles chkImportarExcel.CheckedChanged

        ' The Excel path, its picker and chkAddElementos are enabled only while chkImportarExcel
        ' is checked.
        cmdSelectXls.Enabled = chkImportarExcel.Checked
        txtExcelPath.Enabled = chkImportarExcel.Checked

        chkAddElementos.Enabled = chkImportarExcel.Checked

    End Sub

    Private Sub txtSeparaV_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub chkSeparaHojas_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Asks for a tracing option from 1 to 5 and, for options 2 to 4, a top-of-pipe tolerance. It
    ''' then rebuilds the PipeReference line in Perfiles_lin for each selected branch.
    ''' </summary>
    Private Sub cmdTrazarTuberia_Click(sender As Object, e As EventArgs)

        Dim sOpcTrazadoTub As String
        Dim dTolClaveSup As Double

        Cursor.Current = Cursors.WaitCursor

        sOpcTrazadoTub = 2
        ' InputBox proposes "1" and returns an empty string when the user cancels or clears the
        ' box.
        sOpcTrazadoTub = InputBox("Opción de trazado de tuberia:" & ChrW(13) & ChrW(10) & "1 - Encaje rasante en punto médio; " & _
                                  ChrW(13) & ChrW(10) & "2 - Encaje rasante punto médio y posterior corrección de clave;" & _
                                  ChrW(13) & ChrW(10) & "3 - Encaje con clave en punto superior;" & _
                                  ChrW(13) & ChrW(10) & "4 - Corregir clave en punto superior sin trazar;" & _
                                  ChrW(13) & ChrW(10) & "5 - No trazar;", "SIGOPRAM", "1")

        If sOpcTrazadoTub = "" Then Exit Sub

        ' The tolerance is entered in centimetres and stored in metres: the default 10 becomes
        ' 0.1. Option 1 leaves it at 0.
        If CDbl(sOpcTrazadoTub) = 2 Or CDbl(sOpcTrazadoTub) = 3 Or CDbl(sOpcTrazadoTub) = 4 Then
            dTolClaveSup = CDbl(InputBox("Tolerancia clave superior (cm)", "SIGOPRAM", "10"))
            dTolClaveSup = dTolClaveSup / 100
        End If

        ' Option 5 stops before any branch is touched.
        If CDbl(sOpcTrazadoTub) = 5 Then Exit Sub

        Try

            Cursor.Current = Cursors.WaitCursor

            Dim dAngVentosas As Double
            dAngVentosas = CDbl(txtAnguloVentosas.Text)
            Dim lExcelLines As New List(Of cExportExcelLine)
            Dim lDesagues As New List(Of cDesagues)
            Dim lVentosas As New List(Of cVentosas)

            ' One cPerfilesL serves every selected branch, so its per-branch state is set again
            ' inside the loop.
            Dim oPerfilesL As New cPerfilesL(m_oProjecte)
            oPerfilesL.oGAM = g_oGlobalsArcGis
            oPerfilesL.ProfTubMin = CDbl(txtZMin.Text)
            oPerfilesL.ProfTubMax = CDbl(txtZmax.Text)
            oPerfilesL.dAngVentosas = dAngVentosas

            Dim dPerfilXOrigen, dPerfilYOrigen As Double
            dPerfilXOrigen = CDbl(txtXOrigenPerfil.Text)
            dPerfilYOrigen = CDbl(txtYOrigenPerfil.Text)
            Dim dOffSetV As Double
            dOffSetV = CDbl(txtSeparaV.Text)

            Dim sRed As String

            With Me

                sRed = m_oProjecte.sRED

                Dim RamalItem As Object
                For Each RamalItem In lstRamales.SelectedItems

                    Dim oTab_Ramal As cTab_Ramals
                    Dim indexRamal As Integer
                    ' Each selected item is converted to an integer branch ID and matched to its
                    ' cTab_Ramals by IDRamal.
                    indexRamal = CInt(RamalItem)
                    oTab_Ramal = m_oProjecte.lTab_Ramals.Find(Function(o_oTab_Ramal As cTab_Ramals) o_oTab_Ramal.IDRamal = indexRamal)
                    Dim lArcosVertices As New List(Of cArcosVertices)

                    oPerfilesL.GetMDTArcosVertices(oTab_Ramal, dL)
                    ' The normalised base polyline is cleared so each trace starts without the
                    ' previous branch's polyline.
                    oPerfilesL.oBaseTuberiaPolylineNormalizada = Nothing

                    ' Option 1 traces only, option 2 traces and then corrects against the
                    ' tolerance, and option 3 traces using the tolerance. Option 4 skips tracing
                    ' here.
                    Select Case CDbl(sOpcTrazadoTub)

                        Case 1

                            lArcosVertices = oPerfilesL.TrazaPoligonaltuberia2_()

                        Case 2

                            lArcosVertices = oPerfilesL.TrazaPoligonaltuberia2_()
                            oPerfilesL.CorrigeTrazaPoligonal(lArcosVertices, dTolClaveSup)

                        Case 3

                            lArcosVertices = oPerfilesL.TrazaPoligonaltuberia3(dTolClaveSup)

                    End Select

                    ' The profile is reloaded from the stored feature, and lTuberiaAV replaces
                    ' lArcosVertices, so the polyline written below comes from this reloaded list.
                    oPerfilesL.GetPerfilTuberiaFromFeature(indexRamal, sRed, True)
                    lArcosVertices = oPerfilesL.lTuberiaAV

                    ' Option 4 corrects the reloaded profile against the tolerance without a new
                    ' trace.
                    If CDbl(sOpcTrazadoTub) = 4 Then
                        oPerfilesL.CorrigeTrazaPoligonal(lArcosVertices, dTolClaveSup)
                    End If

                    Dim oPipeRefFClass As IFeatureClass
                    Dim qFilter As IQueryFilter = New QueryFilter

                    ' The filter matches this branch, this network and Layer PipeReference.
                    ' Apostrophes in the network name are doubled to keep the SQL literal intact.
                    qFilter.WhereClause = "IDRamal=" & CStr(indexRamal) & " and Red='" & Replace(sRed, "'", "''") & "' And Layer ='PipeReference'"
                    oPipeRefFClass = oPerfilesL.oGAM.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_lin", True)

                    ' Deleting every matching feature first means the insert below replaces the
                    ' branch's reference line instead of adding a second one.
                    Dim pIFeatCursor As IFeatureCursor = oPipeRefFClass.Update(qFilter, False)

                    Dim ptFeat As IFeature = pIFeatCursor.NextFeature

                    Do Until ptFeat Is Nothing
                        pIFeatCursor.DeleteFeature()
                        ptFeat = pIFeatCursor.NextFeature
                    Loop


                    Dim lineBuffer As IFeatureBuffer = oPipeRefFClass.CreateFeatureBuffer

                    ' The update cursor is released before an insert cursor is opened on the same
                    ' feature class, so it no longer holds its COM resources.
                    If Marshal.IsComObject(pIFeatCursor) Then Marshal.FinalReleaseComObject(pIFeatCursor)
                    ' Insert(True) buffers the new feature; releasing this cursor after
                    ' InsertFeature completes the write.
                    pIFeatCursor = oPipeRefFClass.Insert(True)

                    ' The buffer is used through its IFeature interface so that Shape and Value
                    ' can be set on it.
                    ptFeat = lineBuffer

                    Dim pPolyline As IPolyline
                    ' The shape is built from the Z values of the vertex list.
                    pPolyline = oPerfilesL.GetPolylinePerfilFromPoints(lArcosVertices, cPerfilesL.AVProperty.Z, 0, 0, 0, 0, 1, False)
                    ptFeat.Shape = pPolyline

                    ptFeat.Value(ptFeat.Fields.FindField("IDRamal")) = indexRamal
                    ptFeat.Value(ptFeat.Fields.FindField("Layer")) = "PipeReference"
                    ptFeat.Value(ptFeat.Fields.FindField("RED")) = sRed
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetXPK")) = 0
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetYZ")) = 0
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetYZFactor")) = 0

                    pIFeatCursor.InsertFeature(ptFeat)
                    If Marshal.IsComObject(pIFeatCursor) Then Marshal.FinalReleaseComObject(pIFeatCursor)

                Next


            End With

        Catch ex As Exception

            ' Any error stops the remaining branches and is shown with its stack trace.
            MsgBox(ex.Message & ChrW(13) & ChrW(10) & ex.StackTrace)

        End Try

    End Sub
    ''' <summary>
    ''' Places air valves and drains on each selected branch's profile, computes their slopes and
    ''' inflow, replaces the branch's points in Perfiles_Pt, and saves valves and drains through
    ''' g_oGlobalsArcGis.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles cmdUbicaVentosasDesagues.Click

        ' -------------------------------------------------
        ' Ubica ventosas y desagues en perfiles longitudinales
        ' -------------------------------------------------

        Dim Culture As System.Globalization.CultureInfo
        ' The culture is cloned so that its number format can be changed. It is then set on the
        ' current thread, where it stays after this handler returns, and CDbl reads "," as the
        ' decimal mark from then on.
        Culture = CType(Application.CurrentCulture.Clone(), System.Globalization.CultureInfo)
        Culture.NumberFormat.NumberDecimalSeparator = ","
        Culture.NumberFormat.NumberGroupSeparator = "."
        System.Threading.Thread.CurrentThread.CurrentCulture = Culture

        Dim sRed As String = m_oProjecte.sRED
        Dim oPerfil As New cPerfilesL(m_oProjecte)
        Dim oGAM As cGlobalsArcMap = g_oGlobalsArcGis

        ' The next point ID is one more than the largest ID in oPerfilPT; for a largest ID of 57
        ' it starts at 58. It is computed once before the branch loop.
        Dim NextID_PerfilPT As Long = GetMaxValue2(g_oGlobalsArcGis.oPerfilPT, "ID", "") + 1


        ' Here each selected item is used as a cTab_Ramals.
        For Each oTab_Ramal_ As cTab_Ramals In lstRamales.SelectedItems()

            Dim iIDRamal As Integer = oTab_Ramal_.IDRamal

            oPerfil.GetPerfilTuberiaFromFeature(iIDRamal, sRed, True)

            Dim lVentosas As New List(Of cVentosas)
            Dim lDesaguesRetorno As New List(Of cDesagues)

            oPerfil.dAngVentosas = CDbl(txtAnguloVentosas.Text)

            ' Fills lVentosas and lDesaguesRetorno for the branch whose profile was just loaded
            ' into oPerfil.
            oPerfil.UbicaDesaguesVentosas2(NextID_PerfilPT, lVentosas, lDesaguesRetorno)

            ' Para tener la última info
            m_oProjecte.Get_ListTabTuberias()
            m_oProjecte.Get_ListTabVentosas()

            Dim DIntReduccionQ As Double
            Dim FReduccionCaudal As Double
            Dim dRadioVentosa As Double
            ' The dot is replaced with a comma before CDbl under the comma-decimal culture, so
            ' "0.8" and "0,8" both give 0.8.
            DIntReduccionQ = CDbl(Replace(txtDIntReduccionQ.Text, ".", ","))
            FReduccionCaudal = (CDbl(Replace(txtFCaudal.Text, ".", ",")))
            dRadioVentosa = CDbl(Replace(txtRadioVentosa.Text, ".", ","))

            ' Each valve gets its slopes from the branch's valves and drains and the valve radius.
            ' Its inflow comes from the project tables refreshed just above.
            For Each oTabVentosa As cVentosas In lVentosas
                oTabVentosa.CalculaPendientes(oPerfil, lVentosas, lDesaguesRetorno, dRadioVentosa)
                oTabVentosa.CalculaQAduccion(m_oProjecte.lArcos, m_oProjecte.lTab_Tuberias, _
                m_oProjecte.lTab_Ventosas, DIntReduccionQ, FReduccionCaudal)
            Next

            ' ****************************
            ' BORRA VENTOSAS Y DESAGUES
            ' ****************************

            Dim qFilter As IQueryFilter = New QueryFilter
            ' No Layer condition is used, so every point of this branch and network in Perfiles_Pt
            ' is deleted: valves, drains and any other layer value.
            qFilter.WhereClause = "IDRamal=" & CStr(iIDRamal) & " and Red='" & Replace(sRed, "'", "''") & "'"

            Dim pFeatureClass As ESRI.ArcGIS.Geodatabase.IFeatureClass = oGAM.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Perfiles_Pt", True)

            Dim pIFeatCursor As IFeatureCursor = pFeatureClass.Update(qFilter, False)
            Dim ptFeat As IFeature = pIFeatCursor.NextFeature
            Dim oPto As IPoint
            Do Until ptFeat Is Nothing
                pIFeatCursor.DeleteFeature()
                ptFeat = pIFeatCursor.NextFeature
            Loop

            If Marshal.IsComObject(pIFeatCursor) Then Marshal.FinalReleaseComObject(pIFeatCursor)

            ' ****************************
            ' FINAL BORRA VENTOSAS Y DESAGUES
            ' ****************************


            Dim ptFeatureBuffer As ESRI.ArcGIS.Geodatabase.IFeatureBuffer
            ' One buffer is reused for every insert. Every field is set again before each
            ' InsertFeature, so no value from the previous row remains.
            ptFeatureBuffer = pFeatureClass.CreateFeatureBuffer
            pIFeatCursor = pFeatureClass.Insert(True)
            ptFeat = ptFeatureBuffer

            Dim dEstatM1 As Double
            Dim dEstatM2 As Double
            Dim sLabelVentosa As String
            For Each oVentosas As cVentosas In lVentosas

                dEstatM1 = oVentosas.m1
                dEstatM2 = oVentosas.m2
                oPto = New PointClass
                ' The point is placed at the plotted profile position. The valve's own X, Y and Z
                ' go into the x, y and z attributes.
                oPto.X = oVentosas.oAV.XPerfilPlot
                oPto.Y = oVentosas.oAV.YPerfilPlot


                ' The valve goes to layer "Ventosas M" when m1 and m2 have opposite signs, and to
                ' "Ventosas I" otherwise. For example, 0.02 and -0.01 multiply to -0.0002 and give
                ' M, while 0.02 and 0.01, or any zero, give I.
                If dEstatM1 * dEstatM2 < 0 Then

                    ptFeat.Shape = oPto

                    ptFeat.Value(ptFeat.Fields.FindField("IDRamal")) = iIDRamal
                    ptFeat.Value(ptFeat.Fields.FindField("Layer")) = "Ventosas M"
                    ptFeat.Value(ptFeat.Fields.FindField("label")) = sLabelVentosa
                    ptFeat.Value(ptFeat.Fields.FindField("Red")) = sRed
                    ptFeat.Value(ptFeat.Fields.FindField("x")) = oVentosas.X
                    ptFeat.Value(ptFeat.Fields.FindField("y")) = oVentosas.Y
                    ptFeat.Value(ptFeat.Fields.FindField("z")) = oVentosas.Z
                    ptFeat.Value(ptFeat.Fields.FindField("pk")) = oVentosas.pK
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetXPK")) = oVentosas.oAV.OffsetXPk
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetYZ")) = oVentosas.oAV.OffsetYZ
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetYZFactor")) = oVentosas.oAV.OffsetYZFactor

                    ptFeat.Value(ptFeat.Fields.FindField("ID")) = oVentosas.ID_PerfilPT
                    pIFeatCursor.InsertFeature(ptFeat)

                Else

                    ptFeat.Shape = oPto

                    ptFeat.Value(ptFeat.Fields.FindField("IDRamal")) = iIDRamal
                    ptFeat.Value(ptFeat.Fields.FindField("Layer")) = "Ventosas I"
                    ptFeat.Value(ptFeat.Fields.FindField("label")) = sLabelVentosa
                    ptFeat.Value(ptFeat.Fields.FindField("Red")) = sRed
                    ptFeat.Value(ptFeat.Fields.FindField("x")) = oVentosas.X
                    ptFeat.Value(ptFeat.Fields.FindField("y")) = oVentosas.Y
                    ptFeat.Value(ptFeat.Fields.FindField("z")) = oVentosas.Z
                    ptFeat.Value(ptFeat.Fields.FindField("pk")) = oVentosas.pK
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetXPK")) = oVentosas.oAV.OffsetXPk
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetYZ")) = oVentosas.oAV.OffsetYZ
                    ptFeat.Value(ptFeat.Fields.FindField("OffSetYZFactor")) = oVentosas.oAV.OffsetYZFactor

                    ptFeat.Value(ptFeat.Fields.FindField("ID")) = oVentosas.ID_PerfilPT
                    pIFeatCursor.InsertFeature(ptFeat)

                End If

            Next

            Dim sLabelDesague As String
            ' Every drain goes to the single layer "Desagues", with the same fields as the valves.
            For Each oDesagues As cDesagues In lDesaguesRetorno

                oPto = New PointClass
                oPto.X = oDesagues.oAV.XPerfilPlot
                oPto.Y = oDesagues.oAV.YPerfilPlot

                ptFeat.Shape = oPto

                ptFeat.Value(ptFeat.Fields.FindField("IDRamal")) = iIDRamal
                ptFeat.Value(ptFeat.Fields.FindField("Layer")) = "Desagues"
                ptFeat.Value(ptFeat.Fields.FindField("label")) = sLabelDesague
                ptFeat.Value(ptFeat.Fields.FindField("Red")) = sRed
                ptFeat.Value(ptFeat.Fields.FindField("x")) = oDesagues.X
                ptFeat.Value(ptFeat.Fields.FindField("y")) = oDesagues.Y
                ptFeat.Value(ptFeat.Fields.FindField("z")) = oDesagues.Z
                ptFeat.Value(ptFeat.Fields.FindField("pk")) = oDesagues.pK
                ptFeat.Value(ptFeat.Fields.FindField("OffSetXPK")) = oDesagues.oAV.OffsetXPk
                ptFeat.Value(ptFeat.Fields.FindField("OffSetYZ")) = oDesagues.oAV.OffsetYZ
                ptFeat.Value(ptFeat.Fields.FindField("OffSetYZFactor")) = oDesagues.oAV.OffsetYZFactor

                ptFeat.Value(ptFeat.Fields.FindField("ID")) = oDesagues.ID_PerfilPT

                pIFeatCursor.InsertFeature(ptFeat)

            Next

            ' Releasing the buffered insert cursor completes the inserts for this branch.
            If Marshal.IsComObject(pIFeatCursor) Then Marshal.FinalReleaseComObject(pIFeatCursor)


            ' The valves and drains computed for this branch are saved with its cTab_Ramals.
            Call g_oGlobalsArcGis.SaveVentosas(lVentosas, m_oProjecte.sRED, oTab_Ramal_, True)
            Call g_oGlobalsArcGis.SaveDesagues(lDesaguesRetorno, m_oProjecte.sRED, oTab_Ramal_, True)


        Next

    End Sub
    ''' <summary>
    ''' Zooms the map to the XAxis line of the first selected branch whenever the selection changes.
    ''' </summary>
    Private Sub lstRamales_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstRamales.SelectedIndexChanged

        ' SelectedItem is Nothing when the selection is cleared.
        If lstRamales.SelectedItem Is Nothing Then Exit Sub

        ' IDRamal is read late-bound from the item.
        Dim lIDRamal As Integer = lstRamales.SelectedItem.IDRamal

        Dim qFilter As IQueryFilter = New QueryFilter
        qFilter.WhereClause = "IDRamal= " & lIDRamal & " And Red = '" & Replace(m_oProjecte.sRED, "'", "''") & "' and Layer='XAxis'"
        Dim PFeatCursor As IFeatureCursor = g_oGlobalsArcGis.oPerfilLin.Search(qFilter, False)
        Dim pFeat As IFeature
        pFeat = PFeatCursor.NextFeature
        ' When the branch has no XAxis feature, the view is left unchanged.
        If Not pFeat Is Nothing Then g_oGlobalsArcGis.ZoomToFeature(pFeat, 100)
        If Marshal.IsComObject(PFeatCursor) Then Marshal.FinalReleaseComObject(PFeatCursor)

        If lstRamales.SelectedItems.Count = 1 Then

        End If

    End Sub
    Private Sub TextBox6_TextChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub txtDistanciaGuitarraPerfil_TextChanged(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Recomputes slopes for the valves already stored on the selected branches. It then recomputes
    ''' inflow for every stored valve and saves them all.
    ''' </summary>
    Private Sub cmdDimensionaVentosasDesagues_Click(sender As Object, e As EventArgs) Handles cmdDimensionaVentosasDesagues.Click

        ' -------------------------------------------------
        ' Dimensiona ventosas
        ' -------------------------------------------------

        Dim Culture As System.Globalization.CultureInfo

        Try

            Culture = CType(Application.CurrentCulture.Clone(), System.Globalization.CultureInfo)
            Culture.NumberFormat.NumberDecimalSeparator = ","
            Culture.NumberFormat.NumberGroupSeparator = "."
            System.Threading.Thread.CurrentThread.CurrentCulture = Culture

            Dim lVentosas As List(Of cVentosas)
            Dim oVentosa As cVentosas = New cVentosas(g_oGlobals.sGeoPath)
            ' Valves and drains are read from the geodatabase, not taken from a previous placement
            ' run.
            lVentosas = oVentosa.GetListOfVentosas("")

            Dim lDesagues As List(Of cDesagues)
            Dim oDesagues As cDesagues = New cDesagues(g_oGlobals.sGeoPath)
            lDesagues = oDesagues.GetListOfDesagues("")

            Dim dRadioVentosa As Double
            dRadioVentosa = CDbl(Replace(txtRadioVentosa.Text, ".", ","))

            Dim sRed As String = m_oProjecte.sRED


            Dim oPerfil As New cPerfilesL(m_oProjecte)

            For Each oTab_Ramal As cTab_Ramals In lstRamales.SelectedItems

                Dim iIDRamal As Integer = oTab_Ramal.IDRamal

                oPerfil.GetPerfilTuberiaFromFeature(iIDRamal, sRed, True)

                Dim lVentosasRamal As New List(Of cVentosas)
                ' Each branch's valves and drains are copied into separate lists, so slopes are
                ' computed against that branch only.
                lVentosasRamal.AddRange(lVentosas.FindAll(Function(oVentosa_ As cVentosas) oVentosa_.IDRamal = iIDRamal))
                Dim lDesaguesRetornoRamal As New List(Of cDesagues)
                lDesaguesRetornoRamal.AddRange(lDesagues.FindAll(Function(oDesagues_ As cDesagues) oDesagues_.IDRamal = iIDRamal))

                ' Slopes are computed on the matching items of lVentosas, the list that is saved
                ' at the end.
                For Each oVentosa1 As cVentosas In lVentosas.FindAll(Function(oVentosa_ As cVentosas) oVentosa_.IDRamal = iIDRamal)
                    oVentosa1.CalculaPendientes(oPerfil, lVentosasRamal, lDesaguesRetornoRamal, dRadioVentosa)
                Next

            Next

            ' Para tener la última info
            m_oProjecte.Get_ListTabTuberias()
            m_oProjecte.Get_ListTabVentosas()

            Dim DIntReduccionQ As Double = CDbl(Replace(txtDIntReduccionQ.Text, ".", ","))
            Dim FReduccionCaudal As Double = (CDbl(Replace(txtFCaudal.Text, ".", ",")))
            ' This loop covers every loaded valve, including those on branches not selected.
            For Each oTabVentosa As cVentosas In lVentosas
                oTabVentosa.CalculaQAduccion(m_oProjecte.lArcos, m_oProjecte.lTab_Tuberias, _
                m_oProjecte.lTab_Ventosas, DIntReduccionQ, FReduccionCaudal)
            Next

            ' Actualiza atributos de ventosas
            Call g_oGlobalsArcGis.SaveVentosas(lVentosas, m_oProjecte.sRED, m_lTabRamals, True)

            MsgBox("Dimensionamiento de ventosas concluido", vbInformation, "SIGOPRAM")
        Catch ex As Exception

            ' Only a generic message is shown, and the exception details are not reported.
            MsgBox("Error al dimesionar ventosas", vbExclamation, "SIGOPRAM")
        End Try

    End Sub

    Private Sub txtRadioVentosa_TextChanged(sender As Object, e As EventArgs) Handles txtRadioVentosa.TextChanged

    End Sub

    Private Sub TabPage1_Click(sender As Object, e As EventArgs) Handles TabPage1.Click

    End Sub

    Private Sub chkUbicaPE_CheckedChanged(sender As Object, e As EventArgs) Handles chkUbicaPE.CheckedChanged

    End Sub
    Private Sub cmdVerLyr_Click(sender As Object, e As EventArgs) Handles cmdVerLyr.Click

        ' -------------------------------------------------
        ' Verificación de capa perfiles longitudinales (sólo para testing)
        ' -------------------------------------------------

        RemoveLayer("Perfiles Longitudinales")
        ' The layer is removed by name and then added again from Perfiles.lyr in
        ' g_oGlobals.sLyrsPath.
        AddLayer(g_oGlobals.sLyrsPath, "Perfiles.lyr", 0, "Perfiles Longitudinales", True, True, True, False)

    End Sub

    ''' <summary>
    ''' Both radio buttons share this handler. Setting chkTrazarTuberia from optEncajaSI also fires
    ''' that box's own handler, which switches GroupBox1, whenever the value changes.
    ''' </summary>
    Private Sub optEncajaNO_CheckedChanged(sender As Object, e As EventArgs) Handles optEncajaNO.CheckedChanged, optEncajaSI.CheckedChanged

        chkTrazarTuberia.Checked = optEncajaSI.Checked
        Label25.Visible = chkTrazarTuberia.Checked
        Panel1.Enabled = chkTrazarTuberia.Checked
        chkImportEjeM.Enabled = chkTrazarTuberia.Checked

    End Sub

End Class
