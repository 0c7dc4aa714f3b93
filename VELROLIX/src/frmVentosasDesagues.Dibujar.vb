' Draws the longitudinal pipe profile of every selected ramal and places, imports or renumbers the
' ventosas, desagues, macizos, generic elements and seccionamientos along it, then plots and saves
' them. The click handler first checks the terrain model, the profile configuration and the three
' feature classes, and asks for the trace option and tolerance. It then loads the element lists
' from the layers or from an Excel sheet. For each ramal it gets the pipe vertex line by tracing
' or by reading the stored profile, positions and numbers the ramal's elements, optionally sizes
' the ventosas, plots, saves and collects export rows. A single cPerfilesL instance and a single
' ID counter are shared across all ramales, and the thread culture is switched to a comma decimal
' separator partway through; Option Compare Text makes string comparisons case-insensitive.
Option Compare Text
Imports VELROLIX.ModTrace
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        ' The current culture is cloned so its separators can be changed without altering the
        ' application's culture object; the clone becomes the thread culture only after the
        ' configuration has been read and saved.
        Dim oCultureInfo As Globalization.CultureInfo = CType(Application.CurrentCulture.Clone(), Globalization.CultureInfo)
        oCultureInfo.NumberFormat.NumberDecimalSeparator = ","
        oCultureInfo.NumberFormat.NumberGroupSeparator = "."
        ' Without a loaded terrain model nothing can be profiled, so the handler stops before
        ' reading any input.
        If g_oGlobalsArcGis.oMDT Is Nothing Then
            MsgBox(g_oRegional.GetRegionalText("spmsg16", g_oGlobals.sDatosPath, "", "", ""), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "SIGOPRAM")
            Exit Sub
        End If
        Try
            ActualizaPerfilConfig(oTab_PerfilConfig)
        Catch ex As Exception
            ' An empty or non-numeric box stops the drawing here, before anything is stored.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "SIGOPRAM")
            Exit Sub
        End Try
        ' Saving only happens after ActualizaPerfilConfig succeeded, so a rejected value never
        ' reaches the stored configuration.
        oTab_PerfilConfig.GuardarConfiguracion()
        ' From here on, implicit string-to-number conversions on this thread read a comma as the
        ' decimal point; for example a tolerance typed as "2,5" becomes 2.5.
        System.Threading.Thread.CurrentThread.CurrentCulture = oCultureInfo

        Dim c As DialogResult
        ' Both confirmations cancel the whole run on anything but OK; the second one appears only
        ' when imported Excel rows replace, rather than add to, the existing elements.
        If chkTrazarTuberia.Checked Then
            c = MessageBox.Show("El actual encaje vertical de la tuberia se borrará y se sustituirá por un nuevo. Seguro que desa continuar?", "SIGOPRAM", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Exclamation)
            If c <> Windows.Forms.DialogResult.OK Then
                Exit Sub
            End If
        End If
        If chkImportarExcel.Checked Then
            If Not chkAddElementos.Checked Then
                c = MessageBox.Show("El actual conjunto de Ventosas, Desagues y Elementos Genericos se borrará!!" + Chr(13) + Chr(10) + "No se añadirán elmentos a la capa de 'Seccionamientos'. Esta debe ser informada manualmente desde los nodos tipo 'VSC'." + Chr(13) + Chr(10) + "Seguro que desa continuar?", "SIGOPRAM", System.Windows.Forms.MessageBoxButtons.OKCancel, System.Windows.Forms.MessageBoxIcon.Exclamation)
                If c <> Windows.Forms.DialogResult.OK Then
                    Exit Sub
                End If
            End If
        End If
        Dim ventosasFC As IFeatureClass = g_oGlobalsArcGis.oVentosasFClass
        Dim DesaguesFC As IFeatureClass = g_oGlobalsArcGis.oDesaguesFClass
        Dim MacizosVFeatureClass As IFeatureClass = g_oGlobalsArcGis.oMacizosVFClass

        Dim OkCapas As Boolean = True

        ' All three feature classes must be present before anything is drawn.
        If ventosasFC Is Nothing Or DesaguesFC Is Nothing Or MacizosVFeatureClass Is Nothing Then
            MsgBox("Debe importar las capas Ventosas y Desagues desde DefSimul\Geo.mdb y volver a abrir ArcMap!", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "SIGOPRAM")
            Exit Sub
        End If
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' sOpT is a String holding the trace option; assigning 2 stores "2", and comparisons such
        ' as sOpT = 4 convert it to a number. A run without pipe tracing keeps "2", which sends it
        ' to reading the stored pipe profile with no correction.
        Dim sOpT As String = 2
        Dim bTrazarTuberia As Boolean = False
        Dim dToleranciaZVel As Double
        If chkTrazarTuberia.Checked Then
            bTrazarTuberia = True
            ' Importing the pipe axis skips the prompt and selects option 6, which reads the
            ' profile from the ZM axis feature.
            If chkImportEjeM.Checked Then
                sOpT = 6
            Else
                sOpT = InputBox("Opción de trazado de tuberia:" + Chr(13) + Chr(10) + "1 - Encaje rasante en punto médio; " + Chr(13) + Chr(10) + "2 - Encaje rasante punto médio y posterior corrección de clave;" + Chr(13) + Chr(10) + "3 - Encaje con clave en punto superior;" + Chr(13) + Chr(10) + "4 - Corregir clave en punto superior sin trazar;" + Chr(13) + Chr(10) + "5 - No trazar;", "SIGOPRAM", 1)
                ' Cancelling the InputBox returns an empty string, which ends the run.
                If sOpT = "" Then
                    Exit Sub
                End If
                ' Options 2, 3 and 4 work against a crown tolerance typed in centimetres and
                ' divided by 100, so the default 10 becomes 0.1.
                If sOpT = 2 Or sOpT = 3 Or sOpT = 4 Then
                    Dim sTolerancia As String = InputBox("Tolerancia clave superior (cm)", "SIGOPRAM", 10)
                    ' Cancel gives an empty string here too, and stops the drawing.
                    If sTolerancia = "" Then Exit Sub
                    dToleranciaZVel = sTolerancia
                    dToleranciaZVel /= 100
                End If
            End If
        End If
        ' Option 4 corrects the stored pipe instead of tracing a new one and option 5 traces
        ' nothing, so both fall through to the branch that reads the existing pipe profile.
        If sOpT = 5 Or sOpT = 4 Then
            bTrazarTuberia = False
        End If
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim oDesagues As New cDesagues(g_oGlobals.sGeoPath)
            Dim oVentosas As New cVentosas(g_oGlobals.sGeoPath)
            Dim oElementosGenericos As cElementosGenericos = New cElementosGenericos
            Dim oSCC As New cSeccionament()
            Dim oMacizosV As New cMacizosV(g_oGlobals.sGeoPath)
            Dim DesaguesList As New List(Of cDesagues)
            Dim VentosasList As New List(Of cVentosas)
            Dim MacizosVList As New List(Of cMacizosV)
            Dim ElementoGenericoList As New List(Of cElementosGenericos)
            Dim seccionamentList As New List(Of cSeccionament)
            Dim ExportLinesExcel As New List(Of cExportExcelLine)
            ' One cPerfilesL instance serves every selected ramal; its configuration is copied
            ' once here, and its per-ramal properties are overwritten on each pass of the loop.
            Dim oPerfilL As New cPerfilesL(m_oprojecte)
            oPerfilL.oGAM = g_oGlobalsArcGis

            oPerfilL.ProfTubMin = oTab_PerfilConfig.ProfTubMin
            oPerfilL.ProfTubMax = oTab_PerfilConfig.ProfTubMax
            oPerfilL.dAngVentosas = oTab_PerfilConfig.dAngVentosas
            Dim dAngVentosas As Double = oTab_PerfilConfig.dAngVentosas
            oPerfilL.BoxTuberiasH = oTab_PerfilConfig.BoxTuberiasH
            oPerfilL.BoxCaualesH = oTab_PerfilConfig.BoxCaualesH
            oPerfilL.BoxPendientesH = oTab_PerfilConfig.BoxPendientesH
            oPerfilL.BoxTerrenoH = oTab_PerfilConfig.BoxTerrenoH
            oPerfilL.BoxBaseRasaH = oTab_PerfilConfig.BoxBaseRasaH
            oPerfilL.BoxEscavacionH = oTab_PerfilConfig.BoxEscavacionH
            oPerfilL.BoxRecobrimentoH = oTab_PerfilConfig.BoxRecobrimentoH
            oPerfilL.dGapGuitarraEjeX = oTab_PerfilConfig.dGapGuitarraEjeX
            oPerfilL.dDistaciaTitulosBarras = oTab_PerfilConfig.dDistaciaTitulosBarras
            oPerfilL.oMDT = oTab_PerfilConfig.oMDT_
            oPerfilL.deltaPksBox = oTab_PerfilConfig.deltaPksBox
            Dim dLRadioVentosa As Double = oTab_PerfilConfig.dLRadioVentosa
            Dim PlotOrigenX As Double = oTab_PerfilConfig.PlotOrigenTotsPerfilsX
            Dim PlotOrigeny As Double = oTab_PerfilConfig.PlotOrigenTotsPerfilsy
            Dim DistAxisY As Double = oTab_PerfilConfig.SeparaVPerfils

            ' Seccionamientos always come from the network, even when the other elements are
            ' imported from Excel.
            seccionamentList = oSCC.GetListOfSeccionaments(m_aRed)
            ' With Excel import the sheet rows fill the lists and a failed read stops the run.
            ' chkAddElementos appends the elements already stored for network m_aRed; without it
            ' only the imported rows are used and MacizosVList stays empty.
            If chkImportarExcel.Checked Then
                If Not ReadPTPerfilExcelTable(m_xlsPath, m_xlsHoja, VentosasList, DesaguesList, ElementoGenericoList) Then
                    Exit Sub
                Else
                    If chkAddElementos.Checked Then
                        VentosasList.AddRange(oVentosas.GetListOfVentosas(m_aRed))
                        DesaguesList.AddRange(oDesagues.GetListOfDesagues(m_aRed))
                        MacizosVList = oMacizosV.GetListOfMacizosV(m_aRed)
                        ElementoGenericoList.AddRange(oElementosGenericos.GetListOfElements().FindAll(Function(w) w.Red = m_aRed))
                    End If

                End If
            Else
                ' Without import every list is the stored set for the network, with generic
                ' elements filtered by their Red.
                VentosasList = oVentosas.GetListOfVentosas(m_aRed)
                DesaguesList = oDesagues.GetListOfDesagues(m_aRed)
                MacizosVList = oMacizosV.GetListOfMacizosV(m_aRed)
                ElementoGenericoList = oElementosGenericos.GetListOfElements().FindAll(Function(w) w.Red = m_aRed)
            End If
            ' Each selected ramal advances the bar up to five times, once after each stage of the
            ' loop, so three ramales give a maximum of 15; a ramal that is skipped or has no pipe
            ' line advances it fewer times.
            ProgressBar1.Maximum = lstRamales.SelectedItems.Count * (5)
            ProgressBar1.Value = 0
            ' The pipe and ventosa tables are loaded into m_oprojecte only when sizing is
            ' requested; in this handler only CalculaQAduccion reads them.
            If chkDimensionaVentDes.Checked Then
                m_oprojecte.Get_ListTabTuberias()
                m_oprojecte.Get_ListTabVentosas()
            End If
            Dim ltabPE As New List(Of cPiezasEspeciales)
            ' Special pieces are read only when they are to be placed; a Nothing result becomes an
            ' empty list so PreparaPE always receives a list.
            If chkUbicaPE.Checked Then
                Dim oPiezasEspeciales As New cPiezasEspeciales(m_oprojecte.sConStringGeo)
                ltabPE = oPiezasEspeciales.GetListOfPE(m_oprojecte.sRED)
                If ltabPE Is Nothing Then
                    ltabPE = New List(Of cPiezasEspeciales)
                End If
                oPiezasEspeciales.Dispose()
            End If
            ' This whole-network assignment is replaced per ramal just before plotting.
            oPerfilL.lelementosGenericos = ElementoGenericoList.FindAll(Function(w) w.Red = m_aRed)
            ' VentNum is the single counter for every new ID_PerfilPT across all ramales, and each
            ' element increments it before taking it: if GetMaxValue2 returns 40 the counter
            ' starts at 41 and the first element numbered gets 42.
            Dim VentNum As Long = GetMaxValue2(g_oGlobalsArcGis.oPerfilPT, "ID", "") + 1
            For Each oTabRam As cTab_Ramals In lstRamales.SelectedItems
                oPerfilL.is3ria = m_oprojecte.isRamal3ria(oTabRam.IDRamal)
                Dim sArcRamalID As String = oTabRam.IDRamal
                Dim svRMANOM As String = oTabRam.NomRamal
                oPerfilL.pkIniramal = m_oprojecte.GetRamalPKIni(sArcRamalID)

                ' The ramal's terrain vertices are loaded first, ahead of every way of obtaining
                ' the pipe line.
                oPerfilL.GetMDTArcosVertices(oTabRam, dL)
                Dim lAvLine As New List(Of cArcosVertices)
                Dim lDesagues As New List(Of cDesagues)
                Dim VentosasNewList As New List(Of cVentosas)
                Dim MacizosVListFilter As New List(Of cMacizosV)
                Dim ElementoGenericoListFiltro As New List(Of cElementosGenericos)
                Dim ListSeccionamientoRamal As New List(Of cSeccionament)


                ' Cleared so that a previous ramal's pipe polyline cannot satisfy the Nothing
                ' checks further down.
                oPerfilL.oBaseTuberiaPolylineNormalizada = Nothing
                ProgressBar1.Value = ProgressBar1.Value + 1
                ' Options 1 and 2 trace with TrazaPoligonaltuberia2_, option 2 then correcting the
                ' crown with the tolerance; option 3 traces with the tolerance directly; option 6
                ' reads the ZM axis, buried unless optImportTop is selected, and skips the ramal
                ' if that read fails. Any other typed value leaves lAvLine as the empty list
                ' created above.
                If bTrazarTuberia Then
                    If sOpT = 1 Then
                        lAvLine = oPerfilL.TrazaPoligonaltuberia2_()
                    ElseIf sOpT = 2 Then
                        lAvLine = oPerfilL.TrazaPoligonaltuberia2_()
                        oPerfilL.CorrigeTrazaPoligonal(lAvLine, dToleranciaZVel)
                    ElseIf sOpT = 3 Then
                        lAvLine = oPerfilL.TrazaPoligonaltuberia3(dToleranciaZVel)
                    ElseIf sOpT = 6 Then
                        Dim bEnterramento As Boolean = True
                        If optImportTop.Checked Then
                            bEnterramento = False
                        End If
                        If oPerfilL.GetPerfilTuberiaFromEjeZMFeature(oTabRam, m_oprojecte.sRED, bEnterramento) Then
                            lAvLine = oPerfilL.lTuberiaAV
                        Else
                            Continue For
                        End If
                    End If
                Else
                    ' Without tracing, the ramal's stored pipe profile is read; if it yields no
                    ' vertices a new line is traced so the ramal still gets a profile, and option
                    ' 4 then corrects its crown.
                    oPerfilL.GetPerfilTuberiaFromFeature(sArcRamalID, m_oprojecte.sRED, True)

                    lAvLine = oPerfilL.lTuberiaAV
                    If lAvLine.Count = 0 Then
                        lAvLine = oPerfilL.TrazaPoligonaltuberia2_()
                    End If
                    If sOpT = 4 Then
                        oPerfilL.CorrigeTrazaPoligonal(lAvLine, dToleranciaZVel)
                    End If


                End If
                ProgressBar1.Value = ProgressBar1.Value + 1
                If Not lAvLine Is Nothing Then
                    ' The vertex list becomes a profile polyline on the Z property, which serves
                    ' as the base pipe line for placing elements and for plotting.
                    Dim oLine As IPolyline = oPerfilL.GetPolylinePerfilFromPoints(lAvLine, cPerfilesL.AVProperty.Z, 0, 0, 0, 0, 1, False)
                    oPerfilL.oBaseTuberiaPolylineNormalizada = oLine
                    ' The ramal's end PK is the largest pkIn in oPerfilL.lTuberiaAV; Max throws on
                    ' an empty list, which ends the run in the outer Catch.
                    Dim dRamlMaxPk As Double = (From w In oPerfilL.lTuberiaAV Select w.pkIn).Max
                    ' Automatic placement runs only when requested and nothing was imported.
                    ' Option 4 places from the corrected vertex list; the other options use
                    ' UbicaDesaguesVentosas2 on the base polyline set above, falling back to the
                    ' vertex list when that polyline is Nothing. New elements are numbered from
                    ' VentNum into VentosasNewList and lDesagues.
                    If optUbicaVDSi.Checked And Not chkImportarExcel.Checked Then
                        If sOpT = 4 Then
                            oPerfilL.UbicaDesaguesVentosas(lAvLine, dAngVentosas, VentNum, VentosasNewList, lDesagues)
                        Else
                            If Not oPerfilL.oBaseTuberiaPolylineNormalizada Is Nothing Then
                                oPerfilL.UbicaDesaguesVentosas2(VentNum, VentosasNewList, lDesagues)
                            Else
                                oPerfilL.UbicaDesaguesVentosas(lAvLine, dAngVentosas, VentNum, VentosasNewList, lDesagues)
                            End If

                        End If

                        ' Macizos, generic elements and seccionamientos are not placed
                        ' automatically; the ramal's existing ones are kept.
                        MacizosVListFilter = MacizosVList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                        ElementoGenericoListFiltro = ElementoGenericoList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                        ListSeccionamientoRamal = seccionamentList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                    Else
                        ' Otherwise the ramal's own elements are picked from the full lists by
                        ' IDRamal.
                        VentosasNewList = VentosasList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                        lDesagues = DesaguesList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                        MacizosVListFilter = MacizosVList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                        ElementoGenericoListFiltro = ElementoGenericoList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                        ListSeccionamientoRamal = seccionamentList.FindAll(Function(w) w.IDRamal = sArcRamalID)

                        If chkImportarExcel.Checked Then

                            ' Imported elements are re-anchored on the ramal: a PK past the
                            ' ramal's end or before pkini is moved, if the user accepts, to 0.01
                            ' inside that limit, so with an end PK of 1250.00 a ventosa at 1260
                            ' goes to 1249.99. Its Z is then interpolated from the pipe at that
                            ' PK, it takes the next VentNum, and X, Y and IDArc come from the
                            ' ramal point at that PK.
                            For Each oVent As cVentosas In VentosasNewList
                                VentNum += 1
                                If oVent.pK > dRamlMaxPk Then
                                    Dim opt As MsgBoxResult = MsgBox("Ventosa con PK = " & Math.Round(oVent.pK, 2) & " superior al pk máximo del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover ventosal al final del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = dRamlMaxPk - 0.01
                                    End If
                                End If
                                If oVent.pK < oTabRam.pkini Then
                                    Dim opt As MsgBoxResult = MsgBox("Ventosa con PK = " & Math.Round(oVent.pK, 2) & " inferior al pk inicial del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover ventosal al inicio del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = oTabRam.pkini + 0.01
                                    End If
                                End If
                                oVent.Z = oPerfilL.InterpolaZporPK2(oVent.pK)
                                oVent.ID_PerfilPT = VentNum
                                Dim oArc As New cArcosVertices
                                oArc = oPerfilL.oProjecte.GetPointFromRamalPK(sArcRamalID, oVent.pK)
                                oVent.X = oArc.X
                                oVent.Y = oArc.Y
                                oVent.IDArc = oArc.IDArc
                            Next
                            ' Macizos follow the same clamping, numbering and positioning as
                            ' ventosas.
                            For Each oVent As cMacizosV In MacizosVListFilter
                                VentNum += 1
                                If oVent.pK > dRamlMaxPk Then
                                    Dim opt As MsgBoxResult = MsgBox("Ventosa con PK = " & Math.Round(oVent.pK, 2) & " superior al pk máximo del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover ventosal al final del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = dRamlMaxPk - 0.01
                                    End If
                                End If
                                If oVent.pK < oTabRam.pkini Then
                                    Dim opt As MsgBoxResult = MsgBox("Ventosa con PK = " & Math.Round(oVent.pK, 2) & " inferior al pk inicial del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover ventosal al inicio del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = oTabRam.pkini + 0.01
                                    End If
                                End If
                                oVent.Z = oPerfilL.InterpolaZporPK2(oVent.pK)
                                oVent.ID_PerfilPT = VentNum
                                Dim oArc As New cArcosVertices
                                oArc = oPerfilL.oProjecte.GetPointFromRamalPK(sArcRamalID, oVent.pK)
                                oVent.X = oArc.X
                                oVent.Y = oArc.Y
                                oVent.IDArc = oArc.IDArc
                            Next
                            ' Desagues and generic elements go through the same steps,
                            ' incrementing the counter after the PK checks instead of before; the
                            ' ID each one receives is the same either way.
                            For Each oVent As cDesagues In lDesagues
                                If oVent.pK > dRamlMaxPk Then
                                    Dim opt As MsgBoxResult = MsgBox("Desagüe con PK = " & Math.Round(oVent.pK, 2) & " superior al pk máximo del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover Desagüe al final del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = dRamlMaxPk - 0.01
                                    End If
                                End If
                                If oVent.pK < oTabRam.pkini Then
                                    Dim opt As MsgBoxResult = MsgBox("Desagüe con PK = " & Math.Round(oVent.pK, 2) & " inferior al pk inicial del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover Desagüe al inicio del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = oTabRam.pkini + 0.01
                                    End If
                                End If
                                VentNum += 1
                                oVent.Z = oPerfilL.InterpolaZporPK2(oVent.pK)
                                oVent.ID_PerfilPT = VentNum
                                Dim oArc As New cArcosVertices
                                oArc = oPerfilL.oProjecte.GetPointFromRamalPK(sArcRamalID, oVent.pK)
                                oVent.X = oArc.X
                                oVent.Y = oArc.Y
                                oVent.IDArc = oArc.IDArc
                            Next
                            For Each oVent As cElementosGenericos In ElementoGenericoListFiltro
                                If oVent.pK > dRamlMaxPk Then
                                    Dim opt As MsgBoxResult = MsgBox("Elemento Genérico con PK = " & Math.Round(oVent.pK, 2) & " superior al pk máximo del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover Elemento Genérico al final del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = dRamlMaxPk - 0.01
                                    End If
                                End If
                                If oVent.pK < oTabRam.pkini Then
                                    Dim opt As MsgBoxResult = MsgBox("Elemento Genérico con PK = " & Math.Round(oVent.pK, 2) & " inferior al pk máximo del ramal (" & oVent.IDRamal & ") = " & Math.Round(dRamlMaxPk, 2) & "!" & vbCrLf & "Desea mover Elemento Genérico al inicio del ramal?", MsgBoxStyle.OkCancel, "SIGOPRAM")
                                    If opt = MsgBoxResult.Ok Then
                                        oVent.pK = oTabRam.pkini + 0.01
                                    End If
                                End If
                                VentNum += 1
                                oVent.Z = oPerfilL.InterpolaZporPK2(oVent.pK)
                                oVent.ID_PerfilPT = VentNum
                                Dim oArc As New cArcosVertices
                                oArc = oPerfilL.oProjecte.GetPointFromRamalPK(sArcRamalID, oVent.pK)
                                oVent.X = oArc.X
                                oVent.Y = oArc.Y
                                oVent.IDArc = oArc.IDArc
                            Next
                        Else
                            ' Elements read from the layers keep their ID_PerfilPT; only those
                            ' marked -1 get a new number, and seccionamientos get one when the
                            ' value is zero or negative.
                            For Each oElem As cVentosas In VentosasNewList.FindAll(Function(w) w.ID_PerfilPT = -1)
                                VentNum += 1
                                oElem.ID_PerfilPT = VentNum
                            Next
                            For Each oElem As cMacizosV In MacizosVListFilter.FindAll(Function(w) w.ID_PerfilPT = -1)
                                VentNum += 1
                                oElem.ID_PerfilPT = VentNum
                            Next

                            For Each oElem As cDesagues In lDesagues.FindAll(Function(w) w.ID_PerfilPT = -1)
                                VentNum += 1
                                oElem.ID_PerfilPT = VentNum
                            Next
                            For Each oelem As cSeccionament In ListSeccionamientoRamal.FindAll(Function(w) w.ID_PerfilPT <= 0)
                                VentNum += 1
                                oelem.ID_PerfilPT = VentNum
                            Next

                            For Each oElem As cElementosGenericos In ElementoGenericoListFiltro.FindAll(Function(w) w.ID_PerfilPT = -1)
                                VentNum += 1
                                oElem.ID_PerfilPT = VentNum
                                ' A generic element's new number is written straight into the
                                ' ElementosGenericos table by OBJECTID, in addition to the save
                                ' after plotting.
                                g_oGlobalsArcGis.oWorkspace.ExecuteSQL("UPDATE ElementosGenericos SET ElementosGenericos.ID_PerfilPT = " & oElem.ID_PerfilPT & " WHERE ElementosGenericos.OBJECTID= " & oElem.OBJECTID)
                            Next

                        End If
                    End If


                    ' IsEVDEPref records whether sizing ran and is passed to the saves of
                    ' ventosas, desagues and seccionamientos.
                    Dim IsEVDEPref As Boolean = False
                    If chkDimensionaVentDes.Checked Then
                        IsEVDEPref = True
                        ' The text boxes accept either separator: dots become commas, which the
                        ' comma-decimal culture reads as decimal points, so "0.25" and "0,25" both
                        ' give 0.25.
                        Dim dQredDI As Double = CDbl(Replace(txtDIntReduccionQ.Text, ".", ","))
                        Dim dcaudal As Double = CDbl(Replace(txtFCaudal.Text, ".", ","))
                        ' For each ventosa the slopes are computed before the flow;
                        ' CalculaQAduccion uses the arcs and the pipe and ventosa tables loaded
                        ' before the loop when this box is checked.
                        For Each oVentosa As cVentosas In VentosasNewList.FindAll(Function(w) w.IDRamal = sArcRamalID)
                            oVentosa.CalculaPendientes(oPerfilL, VentosasNewList, lDesagues, dLRadioVentosa)
                            oVentosa.CalculaQAduccion(m_oprojecte.lArcos, m_oprojecte.lTab_Tuberias, m_oprojecte.lTab_Ventosas, dQredDI, dcaudal)
                        Next

                    End If

                    ProgressBar1.Value = ProgressBar1.Value + 1
                    ' With no base polyline, or with option 4, a plain polyline is built with PK
                    ' on X and pipe Z on Y, Z and M set to zero; under option 4 it replaces the
                    ' one built earlier, so plotting uses the corrected vertices directly.
                    If oPerfilL.oBaseTuberiaPolylineNormalizada Is Nothing Or sOpT = 4 Then
                        Dim pPointColletion4 As IPointCollection4 = New PolylineClass
                        For Each ob As cArcosVertices In lAvLine
                            Dim oPoint As IPoint = New PointClass
                            oPoint.X = ob.pkIn
                            oPoint.Y = ob.Z
                            oPoint.Z = 0
                            oPoint.M = 0
                            pPointColletion4.AddPoint(oPoint)
                        Next
                        Dim oInPolyline As IPolyline = pPointColletion4
                        oPerfilL.oBaseTuberiaPolylineNormalizada = oInPolyline

                    End If


                    ' The ramal's element lists and layout are handed to the shared cPerfilesL
                    ' before PlotPerfiles, which draws from these properties.
                    oPerfilL.lDesagues = lDesagues
                    oPerfilL.lVentosas = VentosasNewList
                    oPerfilL.lMacizosV = MacizosVListFilter
                    oPerfilL.lelementosGenericos = ElementoGenericoListFiltro.FindAll(Function(w) w.IDRamal = sArcRamalID)

                    'seccionamentos
                    oPerfilL.PreparaSeccionaments(seccionamentList, sArcRamalID)
                    oPerfilL.PreparaPE(ltabPE, sArcRamalID)
                    oPerfilL.MargenHojas = oTab_PerfilConfig.SeparaHHojas
                    oPerfilL.OffsetYZFactor = oTab_PerfilConfig.FactorY
                    oPerfilL.ImpresioPorHojas = True
                    oPerfilL.Red = m_oprojecte.sRED
                    oPerfilL.RamalID = sArcRamalID
                    oPerfilL.lTuberiaAV = lAvLine
                    ' Each profile is shifted by its ramal number: sArcRamalID is converted to a
                    ' number, so with PlotOrigenX 0 and DistAxisY 500, ramal "3" starts at 1000.
                    oPerfilL.OrigenPerfilX = PlotOrigenX + DistAxisY * (sArcRamalID - 1)
                    oPerfilL.ZAxisMajorMultiples = 50
                    oPerfilL.ZAxisLengthMax = oTab_PerfilConfig.ZAxisLengthMax
                    oPerfilL.lTabRamales = m_lTabRamals
                    oPerfilL.NomRamal = oTabRam.NomRamal
                    oPerfilL.pkIniramal = m_oprojecte.GetRamalPKIni(oPerfilL.RamalID)
                    ' With separate sheets the configured sheet length in PK is used; otherwise
                    ' 9999999 is set in its place.
                    If chkSeparaHojas.Checked Then
                        oPerfilL.LongitudHojaPK = oTab_PerfilConfig.LongitudHojaPK
                        oPerfilL.ZAxisLengthMax = oTab_PerfilConfig.ZAxisLengthMax
                    Else
                        oPerfilL.LongitudHojaPK = 9999999
                        oPerfilL.ZAxisLengthMax = oTab_PerfilConfig.ZAxisLengthMax
                    End If
                    oPerfilL.PlotPerfiles(chkUbicaPE.Checked, chkUbicaNodos.Checked, chkRepresentaPiezometricas.Checked)

                    ProgressBar1.Value = ProgressBar1.Value + 1


                    ' Saving runs per ramal after plotting, with the network and the ramal;
                    ' generic elements always pass True rather than IsEVDEPref.
                    g_oGlobalsArcGis.SaveVentosas(VentosasNewList, m_oprojecte.sRED, oTabRam, IsEVDEPref)
                    g_oGlobalsArcGis.SaveDesagues(lDesagues, m_oprojecte.sRED, oTabRam, IsEVDEPref)
                    g_oGlobalsArcGis.saveElementosGenericos(ElementoGenericoListFiltro, m_oprojecte.sRED, oTabRam, True)
                    g_oGlobalsArcGis.SaveSeccionamentos(ListSeccionamientoRamal, m_oprojecte.sRED, oTabRam, IsEVDEPref)
                    ' One export row per terrain vertex holds terrain Z, terrain Z minus the
                    ' minimum and maximum depths, and pipe Z interpolated at the vertex PK. A
                    ' vertex is labelled only when a ventosa or desague has exactly that PK; if
                    ' both do, "Desague" wins because it is set last.
                    If chkExportExcel.Checked Then
                        For Each ob As cArcosVertices In oPerfilL.lMDTVertices
                            Dim AvZ As Double = oPerfilL.InterpolaZporPK2(ob.pkIn)
                            Dim oExp As New cExportExcelLine
                            oExp.IDArc = ob.IDArc
                            oExp.IDRamal = ob.iRamal
                            oExp.pk = ob.pkIn
                            oExp.X = ob.X
                            oExp.Y = ob.Y
                            oExp.MDT_Z = ob.Z
                            oExp.MDT_Zmin = ob.Z - oPerfilL.ProfTubMin
                            oExp.MDT_ZMax = ob.Z - oPerfilL.ProfTubMax
                            oExp.Tub_Z = AvZ
                            Dim oventosa As cVentosas = VentosasNewList.Find(Function(w) w.pK = ob.pkIn)
                            Dim oDesague As cDesagues = lDesagues.Find(Function(w) w.pK = ob.pkIn)
                            If Not oventosa Is Nothing Then
                                oExp.Elemento = "Ventosa"
                            End If
                            If Not oDesague Is Nothing Then
                                oExp.Elemento = "Desague"
                            End If

                            ExportLinesExcel.Add(oExp)
                        Next

                    End If

                    ProgressBar1.Value = ProgressBar1.Value + 1
                End If
            Next
            ' Rows from all ramales go into one ExportPerfil.csv in the simulation folder, written
            ' once after the loop.
            If chkExportExcel.Checked Then
                ExportToFile(ExportLinesExcel, g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\ExportPerfil.csv", True)
            End If

            ProgressBar1.Value = 0
            System.Windows.Forms.Cursor.Current = Cursors.Default
        Catch ex As Exception
            ' Any exception ends the whole run and shows its message and stack trace; the handler
            ' does nothing to undo ramales already plotted and saved.
            MsgBox(ex.Message & ex.StackTrace)
        End Try


    End Sub

End Class
