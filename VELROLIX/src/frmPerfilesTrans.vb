' Builds a longitudinal profile for each branch of the current network, lists them, and lets the
' user preview, recompute and store cross sections at pk stations along the selected branches.
' Load and the network-change event both run SetUpForm, which rebuilds the project and the bound
' profile list. Selecting a branch fills the pk combo from the spacing box. Choosing or typing a
' pk draws its section into PictureBox1 and zooms the map. The two command buttons delete old
' section rows before writing new ones. Numbers typed by the user are read under a comma-decimal
' culture, and pks are rewritten with a dot before they go into SQL text.
Option Compare Text
Imports VELROLIX.ModVar
Imports VELROLIX.cPerfilesL
Imports System.Data
Imports System.Web
Imports System.Linq.Enumerable
Imports System.Globalization
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Geodatabase
Imports System.Runtime.InteropServices.Marshal
Imports System
Public Class frmPerfilesTrans

    ''' <summary>
    ''' Project rebuilt by every SetUpForm call; every profile in m_lPerfiles is built against it.
    ''' </summary>
    Private oProjecte As cProjecte
    Private m_gEvent As cGlobalEvents
    ''' <summary>
    ''' Section types loaded once at Load, after the branches are bound.
    ''' cbxPK_SelectionChangeCommitted skips all work while this is still Nothing.
    ''' </summary>
    Private m_lSecTipo As List(Of cTab_SeccionesTipo)
    ''' <summary>
    ''' Bound to lstPerfilesL. SetUpForm replaces it with a new sorted list each time.
    ''' </summary>
    Dim m_lPerfiles As New List(Of cPerfilesL)
    ''' <summary>
    ''' Network key passed to SetUpForm and replaced whenever the network-change event fires. It is
    ''' also the RED value used by the deletes and inserts below.
    ''' </summary>
    Public m_aRed As String
    ''' <summary>
    ''' Scale passed to every CalculaPerfilTransversal call. No code in this form changes it from 1.
    ''' </summary>
    Dim FEscala As Double = 1.0#
    Private Sub frmPerfilesTrans_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' SUSCRIBIRSE
        AddHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        g_oRegional.UpdateControlText("", Me)
        ' The culture is cloned, changed and reassigned. From then on, text such as "12,5"
        ' converts to 12.5, and a Double converts back to text with a comma.
        Dim MyCI As CultureInfo = System.Windows.Forms.Application.CurrentCulture.Clone
        MyCI.NumberFormat.NumberDecimalSeparator = ","
        MyCI.NumberFormat.NumberGroupSeparator = "."
        System.Windows.Forms.Application.CurrentCulture = MyCI

        ' Without a geodatabase path no profiles are built, so the list stays empty and the
        ' warning below is shown.
        If Not g_oGlobals.sGeoPath Is Nothing Then
            SetUpForm(m_aRed)
        End If
        ' The spacing box is filled only after SetUpForm has bound the list.
        txtDeltaPK.Text = g_dpkPerfilesT
        Dim oSecTipo As New cTab_SeccionesTipo
        m_lSecTipo = oSecTipo.GetListOfSeccionesTipo(True)


        ' Selecting the first branch fills the pk combo through lstRamales_SelectedIndexChanged.
        If lstPerfilesL.Items.Count = 0 Then
            MsgBox("No hay perfiles longitudinales creados!", vbExclamation + vbOKOnly, "SIGOPRAM")
        Else
            lstPerfilesL.SelectedIndex = 0
        End If


    End Sub
    Private Sub CambiaRedEventFired(ByVal sender As Object, ByVal typ As String, ByVal msg As String)
        Dim txt = System.DateTime.Now.ToLocalTime.ToString & " received " & typ & " / " & msg & vbCrLf
        ' The event's type argument is taken as the new network key, and the whole form is rebuilt
        ' for it.
        m_aRed = typ
        SetUpForm(m_aRed)

    End Sub
    Private Sub SetUpForm(ByVal aRED As String)

        ' The list is unbound before the old profiles are cleared, so the ListBox is not left
        ' pointing at a list that is changing under it.
        lstPerfilesL.DataSource = Nothing
        m_lPerfiles.Clear()

        ' The project is prepared in a fixed order: branch table, node classification, pressures,
        ' branch list, pipe dictionary, then exterior diameters. The profiles built below read
        ' what these calls fill in.
        oProjecte = New cProjecte(g_oGlobals.sConnString, aRED, g_oGlobals, 2, False, False, False, True, False, Nothing, False, False)
        g_oGlobalsArcGis.ActualizaTab_Ramales(oProjecte)
        oProjecte.ClasificaNodosConRamalPks()
        oProjecte.InformaPresionesArcosVertices()

        oProjecte.Get_ListaTab_Ramals(aRED, Nothing)
        oProjecte.SetTuberiasDic(True)
        oProjecte.CalculaDExteriorTuberias()


        Dim sRamalsSense As String
        ' Every branch is flagged as tertiary or not before any profile is built from it.
        oProjecte.lTab_Ramals.ForEach(Sub(w) w.bIsRamal3ria = oProjecte.isRamal3ria(w.IDRamal))

        Dim lRamals = oProjecte.lTab_Ramals.OrderBy(Function(t) t.IDRamal).ToList

        Dim oPerfilL As cPerfilesL
        For Each oTab_Ramal In lRamals
            ' A branch with no arcs in the project gets no profile. Its name and id are collected,
            ' for example " R1(3) R4(7)", and reported once after the loop.
            If oProjecte.lArcos.FindAll(Function(w) w.iRamalId = oTab_Ramal.IDRamal).Count > 0 Then
                oPerfilL = New cPerfilesL(oProjecte)
                oPerfilL.oGAM = g_oGlobalsArcGis
                oPerfilL.GetMDTArcosVertices(oTab_Ramal, 5)
                oPerfilL.GetPerfilTuberiaFromFeature(oTab_Ramal.IDRamal, oProjecte.sRED, True)
                oPerfilL.Red = oProjecte.sRED

                ' A profile is kept only when its pipe has more than one arc vertex. With a single
                ' point there is nothing to draw along the branch, and such a branch is dropped
                ' without a message.
                If oPerfilL.lTuberiaAV.Count > 1 Then
                    g_oGlobalsArcGis.GetArcosVerticesSegments(oProjecte, Nothing, "", oTab_Ramal.IDRamal, False)
                    oPerfilL.RamalID = oTab_Ramal.IDRamal
                    oPerfilL.NomRamal = oTab_Ramal.NomRamal
                    oPerfilL.pkIniramal = oTab_Ramal.pkini
                    m_lPerfiles.Add(oPerfilL)
                End If
            Else
                sRamalsSense = sRamalsSense & " " & oTab_Ramal.NomRamal & "(" & oTab_Ramal.IDRamal & ")"

            End If
        Next
        If Len(sRamalsSense) > 0 Then
            MsgBox("No se han encontrados arcos de los ramales " & sRamalsSense)
        End If
        ' Branches are built in IDRamal order but shown sorted by name.
        m_lPerfiles = m_lPerfiles.OrderBy(Function(t) t.NomRamal).ToList
        lstPerfilesL.DataSource = m_lPerfiles


    End Sub

    Private Sub frmPerfilesTrans_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Clearing the global reference and unsubscribing lets the form be created again cleanly.
        ' Making g_App visible again restores the main application window.
        thePerfilesTransForm = Nothing

        RemoveHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        g_App.Visible = True

    End Sub

    Private Sub cbxPK_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles cbxPK.SelectionChangeCommitted

        If Not m_lSecTipo Is Nothing Then

            If cbxPK.SelectedIndex <> 0 Then
                Dim oPk As Double = cbxPK.SelectedItem
                If lstPerfilesL.SelectedItems.Count = 0 Then Exit Sub
                Dim oPerfilL As cPerfilesL = lstPerfilesL.SelectedItems(0)
                '---- todos los pk's
                Dim oPerfilesTrans As New cPerfilesT
                ' This call uses False for its fourth argument, while the batch and single-pk
                ' saves pass True.
                oPerfilesTrans = oPerfilL.CalculaPerfilTransversal(m_lSecTipo, oPk, False, False, FEscala)

                If oPerfilesTrans.oSecTipo Is Nothing Then
                    MsgBox("Arcos del ramal " & oPerfilL.RamalID & " (pk: " & oPk & ") con sección tipo desconocida!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    Exit Sub
                End If

                oPerfilesTrans.oSecTipo.DibujaSeccionTipo(PictureBox1, True, oPerfilesTrans.Titulo)

                Dim lRamalId As Integer = oPerfilesTrans.IDRamal
                Dim oQFilter As IQueryFilter = New QueryFilter
                ' The pk is turned to text under the comma culture and then given a dot for the
                ' query. For example, 125,5 becomes "125.5". IndexCamada=0 picks a single feature
                ' of the stored section to zoom to.
                oQFilter.WhereClause = "IDRamal= " & lRamalId & " And Red = '" & Replace(oPerfilesTrans.Red, "'", "''") & "' and IndexCamada=0 and pk=" & Replace(oPk, ",", ".")
                Dim m_oFCursor As IFeatureCursor = g_oGlobalsArcGis.oPerfilTrans.Search(oQFilter, False)
                Dim oFeature As IFeature = m_oFCursor.NextFeature
                If Not oFeature Is Nothing Then
                    g_oGlobalsArcGis.ZoomToFeature(oFeature, 5)

                End If
                ' The cursor is a COM object and is released at once, rather than holding the
                ' feature class cursor until garbage collection.
                If Not m_oFCursor Is Nothing AndAlso IsComObject(m_oFCursor) Then FinalReleaseComObject(m_oFCursor)
            Else
                PictureBox1.Image = Nothing
            End If

        End If
    End Sub
    Private Sub lstRamales_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstPerfilesL.SelectedIndexChanged


        If lstPerfilesL.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim oPerfilL As cPerfilesL = lstPerfilesL.SelectedItems(0)


        cbxPK.Items.Clear()
        cbxPK.Items.Add("Todos")

        ' The spacing is parsed with the comma-decimal culture set at load. An empty or non-numeric
        ' box, or a spacing that rounds to no whole metre (GetPKList's step), lists no pks.
        Dim vD As Double
        If IsNumeric(txtDeltaPK.Text) Then vD = txtDeltaPK.Text
        If Math.Round(vD) <= 0 Then Exit Sub
        Dim lPks As List(Of Double) = oPerfilL.GetPKList(vD)

        For Each vpk In lPks
            cbxPK.Items.Add(vpk)
        Next
        ' Selecting the first pk by code does not raise SelectionChangeCommitted, so no section is
        ' drawn here.
        cbxPK.SelectedIndex = 1

        '---- dibuja el perfil longitudinal
        Dim lRamalId As Integer = oPerfilL.RamalID
        Dim oQFilter As IQueryFilter = New QueryFilter
        ' The zoom target is the XAxis feature of the stored longitudinal profile, for this branch
        ' and network.
        oQFilter.WhereClause = "IDRamal= " & lRamalId & " And Red = '" & Replace(oPerfilL.Red, "'", "''") & "' and Layer='XAxis'"
        Dim m_oFCursor As IFeatureCursor = g_oGlobalsArcGis.oPerfilLin.Search(oQFilter, False)
        Dim oFeature As IFeature = m_oFCursor.NextFeature
        If Not oFeature Is Nothing Then
            g_oGlobalsArcGis.ZoomToFeature(oFeature, 100)

        End If


    End Sub
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
    Private Function GetPlotTipo() As cPerfilTransPlotConfig
        ' Only the grouped layout reads columns and rows, and both grouped and horizontal layouts
        ' read the margin. If more than one option were checked, the later test here would decide
        ' the plot type.
        Dim oConfig As New cPerfilTransPlotConfig
        If optAgrupados.Checked = True Then
            oConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.Agrupados
            ' These assignments convert text to numbers, so a non-numeric box throws here. That is
            ' why both save buttons call this before they delete anything.
            oConfig.Plotdx = txtMargenEntrePerfil.Text
            oConfig.PlotNCol = txtPlotNCol.Text
            oConfig.PlotNLin = txtPlotNLin.Text

        End If
        If optPerfilLong.Checked = True Then oConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.SobrePerfilLongitudinal
        If optPlanta.Checked = True Then oConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.SobrePlanta
        If optLinea.Checked = True Then
            oConfig.PlotTipo = cPerfilTransPlotConfig.PlotType.Horizontales
            oConfig.Plotdx = txtMargenEntrePerfil.Text
        End If

        Return oConfig
    End Function
    Private Sub cmdPerfilesTrans_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPerfilesTrans.Click
        ' A spacing that lists no pks (see lstRamales_SelectedIndexChanged) is refused, and the
        ' layout is read, before any section is deleted: a layout box it cannot read deletes none.
        If Not IsNumeric(txtDeltaPK.Text) OrElse Math.Round(CDbl(txtDeltaPK.Text)) <= 0 Then
            MsgBox("Intervalo no válido", MsgBoxStyle.Exclamation, "SIGOPRAM")
            Exit Sub
        End If
        ' The accepted spacing is stored globally, so the next time the form loads it starts with
        ' it.
        g_dpkPerfilesT = CDbl(txtDeltaPK.Text)
        Dim oPlotConfig As cPerfilTransPlotConfig = GetPlotTipo()

        Dim oPerfilL As cPerfilesL
        Dim lPerfilesT As New List(Of cPerfilesT)
        ' Three steps per branch: before the delete, after its pks, and after its volumes. The
        ' final step after the loop cannot push the value past Maximum.
        ProgressBar2.Maximum = lstPerfilesL.SelectedItems.Count * 3
        ProgressBar2.Step = 1
        ProgressBar2.Value = 0

        For Each oPerfilL In lstPerfilesL.SelectedItems
            ProgressBar2.PerformStep()
            ' All stored sections of the branch are removed from both tables before they are
            ' recomputed. Pks that no longer fall on the spacing leave no rows behind.
            Dim sSQL As String = "DELETE * FROM PerfilesTrans wHERE RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & oPerfilL.RamalID
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL(sSQL)
            sSQL = "DELETE * FROM PerfilesTrans_pT wHeRE RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & oPerfilL.RamalID
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL(sSQL)

            Dim vD As Double = txtDeltaPK.Text
            Dim lPerfilesTdelTramo As New List(Of cPerfilesT)

            Dim nIndexArco As Integer = 0
            Dim lPks As List(Of Double) = oPerfilL.GetPKList(vD)
            ProgressBar1.Maximum = lPks.Count
            ProgressBar1.Step = 1
            ProgressBar1.Value = 0
            For Each vPk In lPks
                ProgressBar1.PerformStep()
                ' The counter advances even for pks that are skipped. For example, with pks 0, 20
                ' and 40 and an unknown section type at 20, the kept sections get Orden 1 and 3.
                nIndexArco = nIndexArco + 1
                Dim oPerfilesTrans As New cPerfilesT
                '---- todos los pk's
                oPerfilesTrans = oPerfilL.CalculaPerfilTransversal(m_lSecTipo, vPk, False, True, FEscala)
                If Not oPerfilesTrans.oSecTipo Is Nothing Then
                    oPerfilesTrans.oSecTipo.DibujaSeccionTipo(PictureBox1, True, oPerfilesTrans.Titulo)
                    oPerfilesTrans.Orden = nIndexArco
                    lPerfilesTdelTramo.Add(oPerfilesTrans)
                Else
                    MsgBox("Seccion tipo desconocida" & vbCrLf & _
                           "Ramal " & oPerfilL.NomRamal & "(" & oPerfilL.RamalID & "), pk=" & vPk)
                End If

            Next

            ProgressBar2.PerformStep()
            ' Volumes are computed per branch, only from that branch's valid sections.
            oPerfilL.CalculaVolumenes(lPerfilesTdelTramo)

            ProgressBar2.PerformStep()
            lPerfilesT.AddRange(lPerfilesTdelTramo)

        Next
        ProgressBar2.PerformStep()
        ' This is called on the last branch of the loop, but it receives the sections of every
        ' selected branch. With no branch selected nothing is saved.
        If Not oPerfilL Is Nothing Then oPerfilL.GuardaPerfilesTrans(lPerfilesT, oPlotConfig)
        ProgressBar1.Value = 0
        ProgressBar2.Value = 0
    End Sub

    ''' <summary>
    ''' Recomputes and stores the section at the one pk in the combo text. This can be a typed pk
    ''' that is not in the list.
    ''' </summary>
    Private Sub cmdDibujarPerfilPK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdDibujarPerfilPK.Click

        If lstPerfilesL.SelectedItems.Count = 0 Then Exit Sub
        Dim OPerfil As cPerfilesL = lstPerfilesL.SelectedItems(0)

        Dim oPerfilesT As New cPerfilesT
        Dim bExisteix As Boolean

        If IsNumeric(cbxPK.Text) Then
            Dim oPK As Double = cbxPK.Text
            ' The section is computed and the layout read first: at a pk whose arcs have no known
            ' section type, or with a layout box that cannot be read, nothing is deleted or registered.
            oPerfilesT = OPerfil.CalculaPerfilTransversal(m_lSecTipo, oPK, False, True, FEscala)
            If oPerfilesT.oSecTipo Is Nothing Then
                MsgBox("Arcos del ramal " & OPerfil.RamalID & " (pk: " & oPK & ") con sección tipo desconocida!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                Exit Sub
            End If
            Dim oPlotConfig As cPerfilTransPlotConfig = GetPlotTipo()
            Dim oQFilter As IQueryFilter = New QueryFilter
            oQFilter.WhereClause = "RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & OPerfil.RamalID & " And PK = " & Replace(oPK, ",", ".")
            ' Existence is checked before the deletes below, so bExisteix tells InsertaPerfilTrans
            ' whether a section was already stored at this pk.
            If g_oGlobalsArcGis.oPerfilTrans.FeatureCount(oQFilter) > 0 Then
                bExisteix = True
            End If

            ' Old rows at this pk are removed from both section tables. The pk is registered as a
            ' singular pk before the section is inserted.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * FROM PerfilesTrans wHERE RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & OPerfil.RamalID & " And PK = " & Replace(oPK, ",", "."))
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * FROM PerfilesTrans_pT wHeRE RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & OPerfil.RamalID & " And PK = " & Replace(oPK, ",", "."))

            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("INSERT INTO TAB_PerfilesTrans_pks (RED, IDRAMAL, PK) VALUES ('" & Replace(m_aRed, "'", "''") & "', " & OPerfil.RamalID & ", " & Replace(oPK, ",", ".") & ")")

            oPerfilesT.oSecTipo.DibujaSeccionTipo(PictureBox1, True, oPerfilesT.Titulo)
            OPerfil.InsertaPerfilTrans(oPerfilesT, bExisteix, oPlotConfig)
        End If

    End Sub

    ''' <summary>
    ''' Unlike lstRamales_SelectedIndexChanged, this accepts any spacing above zero. It also does
    ''' not set a selection.
    ''' </summary>
    Private Sub txtDeltaPK_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim vD As Double
        If IsNumeric(txtDeltaPK.Text) Then
            vD = txtDeltaPK.Text
        End If
        If vD > 0 Then
            If Not lstPerfilesL.SelectedItem Is Nothing Then
                Dim oPerfilL As cPerfilesL = lstPerfilesL.SelectedItem
                cbxPK.Items.Clear()
                cbxPK.Items.Add("Todos")

                ' Each Double pk is converted to Integer as it is added. Integer conversion rounds
                ' half to even, so 12.5 is listed as 12.
                For Each vpk As Integer In oPerfilL.GetPKList(vD)
                    cbxPK.Items.Add(vpk)
                Next

            End If
        End If
    End Sub
    Private Sub txtDeltaPK_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Keystrokes for which TrapKey returns True are marked handled and never reach the box.
        e.Handled = TrapKey(Asc(e.KeyChar), False)
    End Sub

    Private Sub cbxPK_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxPK.SelectedIndexChanged

    End Sub
    Private Sub cbxPK_TextChanged(sender As Object, e As EventArgs) Handles cbxPK.TextChanged
    End Sub

    ''' <summary>
    ''' Pressing Enter previews the section at a typed pk without storing anything. Unlike
    ''' SelectionChangeCommitted, it does not zoom the map.
    ''' </summary>
    Private Sub cbxPK_KeyUp(sender As Object, e As KeyEventArgs) Handles cbxPK.KeyUp
        If e.KeyCode = Keys.Enter Then
            '---- todos los pk's
            If lstPerfilesL.SelectedItems.Count = 0 Then Exit Sub
            Dim oPerfilL As cPerfilesL = lstPerfilesL.SelectedItems(0)
            If IsNumeric(cbxPK.Text) Then
                Dim oPk As Double = cbxPK.Text
                Dim oPerfilesTrans As New cPerfilesT
                oPerfilesTrans = oPerfilL.CalculaPerfilTransversal(m_lSecTipo, oPk, False, False, FEscala)
                If oPerfilesTrans.oSecTipo Is Nothing Then
                    MsgBox("Arcos del ramal " & oPerfilL.RamalID & " (pk: " & oPk & ") con sección tipo desconocida!", MsgBoxStyle.Exclamation, "SIGOPRAM")
                    Exit Sub
                End If
                oPerfilesTrans.oSecTipo.DibujaSeccionTipo(PictureBox1, True, oPerfilesTrans.Titulo)
            End If
        End If

    End Sub

    Private Sub frmPerfilesTrans_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.ResizeEnd
        If lstPerfilesL.SelectedItems.Count = 0 Then
            Exit Sub
        End If
        Dim oPerfilL As cPerfilesL = lstPerfilesL.SelectedItems(0)
        If IsNumeric(cbxPK.Text) Then
            Dim oPk As Double = cbxPK.Text
            Dim oPerfilesTrans As New cPerfilesT
            oPerfilesTrans = oPerfilL.CalculaPerfilTransversal(m_lSecTipo, oPk, False, False, FEscala)
            If Not oPerfilesTrans.oSecTipo Is Nothing Then oPerfilesTrans.oSecTipo.DibujaSeccionTipo(PictureBox1, True, oPerfilesTrans.Titulo)
        End If
    End Sub

    Private Sub optAgrupados_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles optAgrupados.CheckedChanged

    End Sub
    ''' <summary>
    ''' Replaces the registered pks of each selected branch with those from ComputePkList at the
    ''' current spacing.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs)
        Dim OPerfilL As cPerfilesL
        Dim lPerfilesT As New List(Of cPerfilesT)

        For Each OPerfilL In lstPerfilesL.SelectedItems


            ProgressBar2.PerformStep()
            ' Old pk rows are deleted before Insert_Tab_PerfilesTrans_Pk adds the new ones, so
            ' running this twice does not duplicate pks.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * FROM TAB_PerfilesTrans_PKs wHERE RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & OPerfilL.RamalID)

            Dim vD As Double = txtDeltaPK.Text
            Dim lPerfilesTdelTramo As New List(Of cPerfilesT)

            Dim nIndexArco As Integer = 0
            Dim lPks As List(Of Double) = OPerfilL.ComputePkList(vD)

            Insert_Tab_PerfilesTrans_Pk(m_aRed, OPerfilL.RamalID, lPks)
        Next

        MsgBox("Pks Insertados en TAb_PerfilesTrans_PKs", MsgBoxStyle.Information)


    End Sub
    ''' <summary>
    ''' Writes one row per pk through a buffered insert cursor. Any failure is shown in a message
    ''' box with its stack trace rather than passed to the caller.
    ''' </summary>
    Sub Insert_Tab_PerfilesTrans_Pk(ByVal aRed As String, ByVal aIdRamal As Integer, ByVal lpks As List(Of Double))

        Try

            Dim lTable As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobalsArcGis.oGlobals.sGeoPath, "TAB_PerfilesTrans_Pks")
            Dim lFeatureCursor As ICursor
            Dim lRowBuffer As IRowBuffer

            ' With buffering on, rows may stay in memory until Flush. The Flush below is needed
            ' for the rows to reach the table.
            lFeatureCursor = lTable.Insert(True)
            For Each pk In lpks
                lRowBuffer = lTable.CreateRowBuffer
                ' The field indexes are looked up by name on every row.
                lRowBuffer.Value(lRowBuffer.Fields.FindField("RED")) = aRed
                lRowBuffer.Value(lRowBuffer.Fields.FindField("IDRamal")) = aIdRamal
                lRowBuffer.Value(lRowBuffer.Fields.FindField("pk")) = pk
                lFeatureCursor.InsertRow(lRowBuffer)
            Next
            lFeatureCursor.Flush()
            If IsComObject(lFeatureCursor) Then FinalReleaseComObject(lFeatureCursor)
        Catch ex As Exception
            MsgBox(ex.Message & ex.StackTrace)
        End Try
    End Sub

    Private Sub txtDeltaPK_TextChanged_1(sender As Object, e As EventArgs) Handles txtDeltaPK.TextChanged

    End Sub

    ''' <summary>
    ''' Registers the pk typed in txtInsertPK once for every selected branch. No check is made for
    ''' an existing row, so entering the same pk again adds it again.
    ''' </summary>
    Private Sub Button1_Click_2(sender As Object, e As EventArgs) Handles Button1.Click
        If Not IsNumeric(txtInsertPK.Text) Then Exit Sub
        Dim vPk = CDbl(txtInsertPK.Text)
        For Each oPerfL As cPerfilesL In lstPerfilesL.SelectedItems
            ' The same comma-to-dot rewrite applies here. For example, 1250,75 is written as
            ' 1250.75.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("INSERT INTO TAB_PerfilesTrans_pks (RED, IDRAMAL, PK) VALUES ('" & Replace(m_aRed, "'", "''") & "', " & oPerfL.RamalID & ", " & Replace(vPk, ",", ".") & ")")
        Next
    End Sub

    ''' <summary>
    ''' Removes every registered pk of each selected branch in the current network. The stored
    ''' sections themselves are left in place.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For Each oPerfL As cPerfilesL In lstPerfilesL.SelectedItems
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE * FROM TAB_PerfilesTrans_pks wHERE RED='" & Replace(m_aRed, "'", "''") & "' and IDRamal =" & oPerfL.RamalID)
        Next

    End Sub

    Private Sub RichTextBox1_TextChanged(sender As Object, e As EventArgs) Handles RichTextBox1.TextChanged

    End Sub
End Class
