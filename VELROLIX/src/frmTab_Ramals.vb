' Lets the user edit the branch table (Tab_Ramals) of one network in a grid and writes edits back
' to the geodatabase. Load and CambiaRedEventFired read the rows through ReadTabRamals, show them
' through FillDGrid and record each branch's start PK as a baseline. MapAddedFlagNode adds a row
' when the map adds a flag node. Save rewrites the network's table rows from the grid inside one
' transaction, synchronises the branches and redraws the PK marker layer of each branch whose
' start PK differs from the baseline, or of every branch when asked. Text and checkbox edits save
' at once, start PK edits wait for Guardar, and Cancelar and the refresh button rebuild every
' branch's PK layer.
Option Compare Text
Imports System.ComponentModel
Imports ESRI.ArcGIS.Geodatabase

Public Class frmTab_Ramals

    ''' <summary>
    ''' Network whose branches are shown. Load reads it, so it must be set before the form is shown,
    ''' and a network change event replaces it.
    ''' </summary>
    Public m_sRed As String
    Dim m_oProjecte As cProjecte

    ''' <summary>
    ''' Rows as last read from the table; Cancelar restores the grid from them.
    ''' </summary>
    Dim m_lBackUpList As List(Of cTab_Ramals)
    ''' <summary>
    ''' False while FillDGrid writes cells, so CellValueChanged does not save a half-filled grid.
    ''' </summary>
    Dim m_GridHasLoaded As Boolean = False
    Dim m_gEvent As cGlobalEvents
    ''' <summary>
    ''' Start PK per branch ID for which the marker layers were last drawn. Save compares the grid
    ''' against it to pick the branches whose PK layer must be rebuilt, so it moves only after a
    ''' rebuild, not when the table is written.
    ''' </summary>
    Dim m_dicAuxIdRamalPkIni As New Dictionary(Of Integer, Double)


    ''' <summary>
    ''' Undoes Load: shows the main application again, clears the global form reference and
    ''' unsubscribes from the global events so the closed form no longer receives them.
    ''' </summary>
    Private Sub frmTab_Ramals_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        g_App.Visible = True
        theTab_RamalsForm = Nothing
        RemoveHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        RemoveHandler cGlobalEvents.evAddFlagNode, AddressOf MapAddedFlagNode
    End Sub

    ''' <summary>
    ''' A left double-click on the form's surface opens FrmRegional modally over the ArcMap window,
    ''' passing this form and its name, and disposes it on return.
    ''' </summary>
    Private Sub Form(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        If e.Button = MouseButtons.Left Then
            Dim frmReg As FrmRegional
            frmReg = New FrmRegional
            frmReg.m_FormName = Me.Name
            frmReg.m_theForm = Me
            frmReg.ShowDialog(g_oGlobalsArcGis.ArcMapOwner)
            frmReg.Dispose()
        End If


    End Sub

    ''' <summary>
    ''' Subscribes to network changes and new flag nodes, sets the control texts, configures the
    ''' grid before filling it, and records the baseline start PKs.
    ''' </summary>
    Private Sub frmTab_Ramals_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        AddHandler cGlobalEvents.evCambiaRedEventRaised, AddressOf CambiaRedEventFired
        AddHandler cGlobalEvents.evAddFlagNode, AddressOf MapAddedFlagNode

        g_oRegional.UpdateControlText("", Me)

        ConfiGrid()
        Dim rTabRamals As List(Of cTab_Ramals)
        rTabRamals = ReadTabRamals(m_sRed)
        FillDGrid(rTabRamals)

        For Each theram As cTab_Ramals In rTabRamals
            ' Dictionary.Add throws if the list holds the same IDRamal twice.
            m_dicAuxIdRamalPkIni.Add(theram.IDRamal, theram.pkini)
        Next
        ' Nothing is pending at load, so Guardar stays disabled until a start PK is edited.
        cmdGuardar.Enabled = False
    End Sub

    ''' <summary>
    ''' Builds a new project for the network and lets ActualizaTab_Ramales refresh the branch table
    ''' from it, then reads the table's rows. The project replaces m_oProjecte and the list becomes
    ''' the backup that Cancelar restores. The parameter shadows the field of the same name.
    ''' </summary>
    Private Function ReadTabRamals(ByVal m_sRed As String) As List(Of cTab_Ramals)
        m_oProjecte = New cProjecte(g_oGlobals.sConnString, m_sRed, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
        g_oGlobalsArcGis.ActualizaTab_Ramales(m_oProjecte)

        Dim oTab_Ramals As cTab_Ramals
        Dim rTabRamals As List(Of cTab_Ramals)
        oTab_Ramals = New cTab_Ramals(g_oGlobals.sConnString)
        rTabRamals = oTab_Ramals.GetListOfRamlas(m_sRed)
        oTab_Ramals.Dispose()
        m_lBackUpList = rTabRamals
        Return rTabRamals
    End Function

    ''' <summary>
    ''' Switches the form to the network named in typ, reloads the grid and rebuilds the baseline
    ''' from the new rows, using the indexer so a repeated ID overwrites instead of throwing.
    ''' </summary>
    Private Sub CambiaRedEventFired(sender As Object, typ As String, msg As String)
        Dim text As String = System.DateTime.Now.ToLocalTime().ToString() & " received " & typ & " / " & msg & ControlChars.NewLine
        m_sRed = typ
        Dim rTabRamals As List(Of cTab_Ramals)
        rTabRamals = ReadTabRamals(m_sRed)
        FillDGrid(rTabRamals)

        m_dicAuxIdRamalPkIni.Clear()
        For Each theram As cTab_Ramals In rTabRamals
            m_dicAuxIdRamalPkIni(theram.IDRamal) = theram.pkini
        Next
    End Sub

    ''' <summary>
    ''' Adds a row for a branch ID created by the flag tool. It rebuilds the row list from the
    ''' current grid, so unsaved edits survive the refill, appends the new branch with start PK 0,
    ''' refills the grid and inserts a table row holding only the network and the ID.
    ''' </summary>
    Private Sub MapAddedFlagNode(sender As Object, msg As String, NewIdFlag As String)
        Dim rTabRamals As New List(Of cTab_Ramals)

        Dim oTabRamal As New cTab_Ramals
        oTabRamal.IDRamal = NewIdFlag
        oTabRamal.NomRamal = "IDRamal = " & NewIdFlag
        oTabRamal.pkini = 0
        oTabRamal.Red = m_sRed


        With DataGridView1
            For icounter As Integer = 0 To .RowCount - 1
                Dim _oramal As New cTab_Ramals
                _oramal.Red = .Rows(icounter).Cells("Red").Value
                _oramal.IDRamal = .Rows(icounter).Cells("IDRamal").Value
                _oramal.NomRamal = .Rows(icounter).Cells("Ramal").Value
                _oramal.clave_obra = .Rows(icounter).Cells("clave_obra").Value
                _oramal.pkini = .Rows(icounter).Cells("pkini").Value
                _oramal.contratista = .Rows(icounter).Cells("contratista").Value
                _oramal.NomRamal_obra = .Rows(icounter).Cells("Ramal_obra").Value
                _oramal.NomRamal_Explota = .Rows(icounter).Cells("Ramal_explota").Value
                ' Checkbox cells hold Booleans; the table stores them as SI or NO.
                _oramal.Projecte = If(.Rows(icounter).Cells("Projecte").Value = True, "SI", "NO")
                _oramal.Obra = If(.Rows(icounter).Cells("Obra").Value = True, "SI", "NO")
                rTabRamals.Add(_oramal)
            Next
        End With

        ' A branch the table already lists keeps its one row.
        If rTabRamals.Exists(Function(w) w.IDRamal = oTabRamal.IDRamal) Then Exit Sub
        rTabRamals.Add(oTabRamal)
        FillDGrid(rTabRamals)

        ' A baseline of 0 matches the new row, so a later Save lists this branch for a layer
        ' rebuild only once a nonzero start PK is entered.
        m_dicAuxIdRamalPkIni(oTabRamal.IDRamal) = oTabRamal.pkini
        ' Quotes in the network name are doubled so the SQL literal stays valid; the other columns
        ' stay empty until a Save rewrites the row from the grid.
        g_oGlobalsArcGis.oWorkspace.ExecuteSQL("INSERT INTO Tab_Ramals (Red, IdRamal) VALUES (" & "'" & Replace(oTabRamal.Red, "'", "''") & "'" & ", " & oTabRamal.IDRamal & ")")


    End Sub


    ''' <summary>
    ''' The designer columns must exist under these names or the indexer throws. ObjectID and Red
    ''' are hidden because they are not edited here.
    ''' </summary>
    Sub ConfiGrid()

        DataGridView1.AllowUserToAddRows = True

        With Me.DataGridView1
            .AllowUserToAddRows = True
            .AllowUserToDeleteRows = True
            .AllowUserToResizeColumns = True

            .Columns("ObjectID").Visible = False
            .Columns("Red").HeaderText = "Red"
            .Columns("Red").Visible = False
            .Columns("IDRamal").HeaderText = "ID Ramal"
            .Columns("Ramal").HeaderText = "Nombre Ramal"
            .Columns("clave_obra").HeaderText = "OT Obra (#4)"
            .Columns("pkini").HeaderText = "Pk Início"
            .Columns("contratista").HeaderText = "Contratista"
            .Columns("ramal_obra").HeaderText = "Ramal Obra"
            .Columns("Ramal_Explota").HeaderText = "Ramal Explotación"
            .Columns("Projecte").HeaderText = "Proyecto"
            .Columns("Obra").HeaderText = "Obra"


        End With
        ' Adding rows ends switched off, so the grid has no new-row placeholder and each row index
        ' in FillDGrid and Save maps to a real branch.
        DataGridView1.AllowUserToAddRows = False



    End Sub

    ''' <summary>
    ''' Replaces the grid rows with the list sorted by IDRamal. The sort builds a new list, so the
    ''' caller's list, such as the backup, keeps its order.
    ''' </summary>
    Private Sub FillDGrid(lTabRamals As List(Of cTab_Ramals))
        m_GridHasLoaded = False
        lTabRamals = (From t As cTab_Ramals In lTabRamals Order By t.IDRamal).ToList()

        With DataGridView1
            ' Without designer columns it returns early and m_GridHasLoaded stays False, so later
            ' edits trigger no save.
            If .ColumnCount = 0 Then Exit Sub
            .Rows.Clear()
            Dim itr As Integer = 0
            For Each _tabRam As cTab_Ramals In lTabRamals
                .Rows.Add()
                .Rows(itr).Cells("ObJectID").Value = _tabRam.OBJECTID
                .Rows(itr).Cells("Red").Value = _tabRam.Red
                .Rows(itr).Cells("IDRamal").Value = _tabRam.IDRamal
                .Rows(itr).Cells("Ramal").Value = _tabRam.NomRamal
                .Rows(itr).Cells("clave_obra").Value = _tabRam.clave_obra
                .Rows(itr).Cells("pkini").Value = _tabRam.pkini
                .Rows(itr).Cells("contratista").Value = _tabRam.contratista
                .Rows(itr).Cells("Ramal_obra").Value = _tabRam.NomRamal_obra
                .Rows(itr).Cells("Ramal_explota").Value = _tabRam.NomRamal_Explota


                ' SI in either case becomes a checked box; anything else, including Nothing,
                ' becomes unchecked.
                .Rows(itr).Cells("Projecte").Value = UCase(_tabRam.Projecte) = "SI"
                .Rows(itr).Cells("Obra").Value = UCase(_tabRam.Obra) = "SI"
                itr += 1
            Next
        End With
        m_GridHasLoaded = True
    End Sub


    ''' <summary>
    ''' Writes the grid to Tab_Ramals and to the project. bUpdateRamalID is passed on to
    ''' SincronizaRamales; bUpdatePkElemetsPlanta collects the branches whose start PK differs from
    ''' the baseline; bUpdataAllBD collects every branch instead; iOptNomRamal picks the column that
    ''' supplies the stored name (0 Ramal, 1 Ramal_obra, 2 Ramal_explota; other values leave it
    ''' unset).
    ''' </summary>
    Private Sub Save(bUpdateRamalID As Boolean,
                    bUpdatePkElemetsPlanta As Boolean,
                    Optional bUpdataAllBD As Boolean = False,
                    Optional iOptNomRamal As Integer = 0)
        Try
            ' The branches as they are in the network now (the flag tool may have changed them since Load).
            m_oProjecte = New cProjecte(g_oGlobals.sConnString, m_sRed, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
            Dim rlIdRamalsNewPK As New List(Of Integer)
            Dim dicNewPkIni As New Dictionary(Of Integer, Double)
            Dim oListTab_Ramals As New List(Of cTab_Ramals)
            With DataGridView1
                For icounter As Integer = 0 To .RowCount - 1
                    Dim _oramal As New cTab_Ramals
                    _oramal.Red = .Rows(icounter).Cells("Red").Value
                    _oramal.IDRamal = .Rows(icounter).Cells("IDRamal").Value

                    ' Only the source of NomRamal follows iOptNomRamal; Ramal_obra and
                    ' Ramal_explota are still read into their own fields below.
                    If iOptNomRamal = 0 Then _oramal.NomRamal = .Rows(icounter).Cells("Ramal").Value
                    If iOptNomRamal = 1 Then _oramal.NomRamal = .Rows(icounter).Cells("Ramal_obra").Value
                    If iOptNomRamal = 2 Then _oramal.NomRamal = .Rows(icounter).Cells("Ramal_explota").Value

                    _oramal.clave_obra = .Rows(icounter).Cells("clave_obra").Value
                    _oramal.pkini = .Rows(icounter).Cells("pkini").Value
                    _oramal.contratista = .Rows(icounter).Cells("contratista").Value

                    ' Example: clave_obra OT7, network N1 and branch 12 give OT7_N1_12.
                    _oramal.IDRamalglobal = _oramal.clave_obra & "_" & _oramal.Red & "_" & _oramal.IDRamal

                    _oramal.NomRamal_obra = .Rows(icounter).Cells("Ramal_obra").Value
                    _oramal.NomRamal_Explota = .Rows(icounter).Cells("Ramal_explota").Value

                    _oramal.Projecte = If(.Rows(icounter).Cells("Projecte").Value = True, "SI", "NO")
                    _oramal.Obra = If(.Rows(icounter).Cells("Obra").Value = True, "SI", "NO")

                    oListTab_Ramals.Add(_oramal)


                    If bUpdatePkElemetsPlanta = True Then
                        'buscam el pk inicial de la bbdd
                        Dim dPKiniBD As Double
                        ' A branch missing from the baseline reads as 0, so a new branch with a
                        ' nonzero start PK counts as changed.
                        m_dicAuxIdRamalPkIni.TryGetValue(_oramal.IDRamal, dPKiniBD)
                        'si és diferent, ha canviat o
                        'si l'he de posar tots
                        If (dPKiniBD <> _oramal.pkini) Or bUpdataAllBD = True Then
                            rlIdRamalsNewPK.Add(_oramal.IDRamal)
                            ' The new start becomes the baseline once its marker layer is rebuilt,
                            ' so the next Save does not list this branch again unless it changes.
                            dicNewPkIni(_oramal.IDRamal) = _oramal.pkini
                        End If
                    End If
                Next
            End With

            ' One step after the rows are written, one after synchronisation and one per rebuilt
            ' PK layer; three changed branches give a maximum of 5.
            ProgressBar1.Maximum = rlIdRamalsNewPK.Count + 2
            ProgressBar1.Value = 0

            Dim _IdRamal As Integer

            g_oGlobalsArcGis.oTransaction.StartTransaction()
            ' All of the network's rows are deleted and rewritten from the grid, so rows the user
            ' removed from the grid are not written back.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from TAB_Ramals Where Red=" & "'" & Replace(m_sRed, "'", "''") & "'")
            Dim _OTable As ITable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobalsArcGis.oGlobals.sGeoPath, "Tab_Ramals")
            Dim oICursor As ICursor = _OTable.Insert(True)

            Dim oRowB As IRowBuffer = _OTable.CreateRowBuffer
            For Each _orp As cTab_Ramals In oListTab_Ramals
                ' A fresh buffer per row. ObjectID is not set, so each rewritten row gets a new
                ' one.
                oRowB = _OTable.CreateRowBuffer
                oRowB.Value(oRowB.Fields.FindField("Red")) = _orp.Red
                oRowB.Value(oRowB.Fields.FindField("IDRamal")) = _orp.IDRamal
                oRowB.Value(oRowB.Fields.FindField("Ramal")) = _orp.NomRamal
                oRowB.Value(oRowB.Fields.FindField("clave_obra")) = _orp.clave_obra
                oRowB.Value(oRowB.Fields.FindField("pkini")) = _orp.pkini
                oRowB.Value(oRowB.Fields.FindField("contratista")) = _orp.contratista
                oRowB.Value(oRowB.Fields.FindField("Ramal_Obra")) = _orp.NomRamal_obra
                oRowB.Value(oRowB.Fields.FindField("Ramal_Explota")) = _orp.NomRamal_Explota
                oRowB.Value(oRowB.Fields.FindField("Projecte")) = _orp.Projecte
                oRowB.Value(oRowB.Fields.FindField("obra")) = _orp.Obra


                oRowB.Value(oRowB.Fields.FindField("idRamalGlobal")) = _orp.clave_obra & "_" & _orp.Red & "_" & _orp.IDRamal
                oICursor.InsertRow(oRowB)
            Next
            If System.Runtime.InteropServices.Marshal.IsComObject(oICursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oICursor)


            ' The project is given the rows just written before SincronizaRamales receives it.
            m_oProjecte.Set_ListTab_Ramals(oListTab_Ramals)

            ProgressBar1.Value = ProgressBar1.Value + 1
            ProgressBar1.Refresh()

            ' A failed synchronisation rolls back the delete and the inserts too. It returns
            ' before any PK layer or the baseline changes, so the same branches are listed again
            ' next time.
            If g_oGlobalsArcGis.SincronizaRamales(m_oProjecte, m_sRed, bUpdateRamalID, rlIdRamalsNewPK) Then
                g_oGlobalsArcGis.oTransaction.CommitTransaction()
            Else
                g_oGlobalsArcGis.oTransaction.AbortTransaction()
                Exit Sub
            End If


            ProgressBar1.Value = ProgressBar1.Value + 1

            ' Rebuilds the PK marker layer of each listed branch from the project's rows for that
            ' ID, after the commit.
            For Each _IdRamal In rlIdRamalsNewPK
                'pk Principal
                g_oGlobalsArcGis.CrearCapaPk(m_oProjecte, m_oProjecte.sRED, m_oProjecte.lTab_Ramals.FindAll(Function(w) w.IDRamal = _IdRamal), g_PKMinTickdL, g_PKMajTickdL, g_PKMinTickL, g_PKMajTickL, True)
                ProgressBar1.Value = ProgressBar1.Value + 1
            Next
            ' Only now do the rebuilt branches' start PKs become the baseline.
            For Each kvPk As KeyValuePair(Of Integer, Double) In dicNewPkIni
                m_dicAuxIdRamalPkIni(kvPk.Key) = kvPk.Value
            Next
            g_oGlobalsArcGis.oMxDoc.ActivatedView.Refresh()
            ' Announces the changed PK origins to other listeners after the view has been redrawn.
            cGlobalEvents.CambiaRamalPKOrigen(Me, "Cambio de origen pk ramales")

        Catch ex As Exception
            g_oGlobalsArcGis.oTransaction.AbortTransaction()
            MsgBox(ex.Message)
        End Try

    End Sub


    ''' <summary>
    ''' Saves pending start PK edits. Only branches whose PK differs from the baseline get new
    ''' layers, and names come from the Ramal column. Label1, shown when a start PK is edited, is
    ''' hidden again.
    ''' </summary>
    Private Sub cmdGuardar_Click(sender As System.Object, e As System.EventArgs) Handles cmdGuardar.Click
        ProgressBar1.Visible = True
        ProgressBar1.Value = 0
        Call Save(True, True, False, 0)
        Label1.Visible = False

        ProgressBar1.Visible = False
        cmdGuardar.Enabled = False
    End Sub

    ''' <summary>
    ''' Restores the rows read at load or at the last reload, then saves them with every branch's PK
    ''' layer rebuilt. Discarded edits may already be in the table through immediate saves or an
    ''' earlier Guardar.
    ''' </summary>
    Private Sub cmdCancelar_Click(sender As System.Object, e As System.EventArgs) Handles cmdCancelar.Click

        'cargar lista anterior
        FillDGrid(m_lBackUpList)
        Call Save(True, True, True, 0)
        cmdGuardar.Enabled = False
    End Sub


    Private Sub DataGridView1_CellContentClick(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick

    End Sub

    Private Sub DataGridView1_CellDoubleClick(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellDoubleClick
    End Sub


    ''' <summary>
    ''' Ignores changes made while the grid is being filled. Text and checkbox columns save at once
    ''' without any PK work; a start PK edit only shows the notice and enables Guardar, because it
    ''' needs the layer rebuild.
    ''' </summary>
    Private Sub DataGridView1_CellValueChanged(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellValueChanged

        If m_GridHasLoaded = False Then Exit Sub
        Dim sColumnname As String

        sColumnname = DataGridView1.Columns(e.ColumnIndex).Name

        If UCase(sColumnname = "RAMAL") Or _
            UCase(sColumnname) = "CLAVE_OBRA" Or _
            UCase(sColumnname) = "CONTRATISTA" Or _
            UCase(sColumnname) = "PROJECTE" Or _
            UCase(sColumnname) = "OBRA" Or _
            UCase(sColumnname) = "ZONA_OBRA" Then

            Call Save(False, False, False, 0)
        End If

        ' Under Option Compare Text the name comparison inside is case-insensitive.
        If UCase(sColumnname = "PKINI") Then
            Label1.Visible = True

            cmdGuardar.Enabled = True

        End If


    End Sub

    Private Sub frmTab_Ramals_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
    End Sub

    Private Sub ProgressBar1_Click(sender As System.Object, e As System.EventArgs) Handles ProgressBar1.Click

    End Sub

    ''' <summary>
    ''' Asks which column supplies the stored branch name. Cancelling the box gives an empty string,
    ''' and any answer other than 0, 1 or 2 also stops before anything is written.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles cmdRefrescarPKs.Click

        Dim sRetType As String
        sRetType = InputBox("Seleccione opción para nombre de ramal:" & vbNewLine & "0-Ramal" & vbNewLine & "1-Ramal Obra" & vbNewLine & "2-Ramal Explotacion" & vbNewLine & "Otro valor para cancelar", "SIGOPRAM", "0")
        If sRetType = "" Then Exit Sub
        If Not (sRetType = "0" Or sRetType = "1" Or sRetType = "2") Then Exit Sub


        ProgressBar1.Visible = True
        ProgressBar1.Value = 0
        ' Forces every branch's PK layer to be rebuilt with the chosen name source.
        Call Save(True, True, True, CInt(sRetType))
        ' The grid and its backup list take the names and PKs just written, so later edits keep them.
        FillDGrid(ReadTabRamals(m_sRed))

        Label1.Visible = False

        ProgressBar1.Visible = False

        ' Runs the project's validation on the project ReadTabRamals just created, and shows
        ' warnings only when it fails, resetting the validator afterwards.
        m_oProjecte.oValidador.reset()
        m_oProjecte.oValidador.ValidaPackSeguimientoObraTCQ(m_oProjecte.sRED)
        If Not m_oProjecte.oValidador.bValidat Then
            m_oProjecte.oValidador.ShowWarnings(Nothing)
            m_oProjecte.oValidador.reset()
        End If

    End Sub

    Private Sub DataGridView1_UserDeletedRow(sender As System.Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DataGridView1.UserDeletedRow

    End Sub

    Private Sub Label1_Click(sender As System.Object, e As System.EventArgs) Handles Label1.Click

    End Sub

    ''' <summary>
    ''' Asks before a user deletion and at once deletes the branch's table row by network and ID,
    ''' with the ID read from the cell at index 2. Cancelling keeps the row in the grid.
    ''' </summary>
    Private Sub DataGridView1_UserDeletingRow(sender As System.Object, e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DataGridView1.UserDeletingRow
        Dim IDRamaleliminado As Integer = e.Row.Cells(2).Value
        Dim iRet As MsgBoxResult = MsgBox("Sec borrará el registro en la tabla [Tab_Ramals]" & vbNewLine & _
                                          "Desea continuar?", MsgBoxStyle.OkCancel, "SIGOPRAM")
        If iRet = MsgBoxResult.Ok Then
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("DELETE FROM TAB_RAMALS WHERE IDRAMAL =" & IDRamaleliminado & " And RED='" & Replace(m_sRed, "'", "''") & "'")
        Else
            e.Cancel = True
        End If

    End Sub

    Private Sub DataGridView1_KeyDown(sender As Object, e As KeyEventArgs) Handles DataGridView1.KeyDown
        ' Mono's grid removes the selected rows on Delete without raising UserDeletingRow (.NET raises it): the
        ' handler runs here, before the grid removes them, and the rows it cancels are unselected so they stay.
        If e.KeyCode <> Keys.Delete OrElse Type.GetType("Mono.Runtime") Is Nothing Then Exit Sub
        ' The selection is copied first because unselecting a row inside the loop changes
        ' SelectedRows.
        For Each oRow As DataGridViewRow In DataGridView1.SelectedRows.Cast(Of DataGridViewRow)().ToList()
            Dim oArgs As New DataGridViewRowCancelEventArgs(oRow)
            DataGridView1_UserDeletingRow(DataGridView1, oArgs)
            If oArgs.Cancel Then oRow.Selected = False
        Next
    End Sub

    ''' <summary>
    ''' Commits checkbox clicks straight away so CellValueChanged runs, and saves, on the click
    ''' instead of when the cell loses focus.
    ''' </summary>
    Private Sub DataGridView1_CurrentCellDirtyStateChanged(sender As Object, e As EventArgs) Handles DataGridView1.CurrentCellDirtyStateChanged
        'This event fires immediate when chechbox value change
        If TypeOf DataGridView1.CurrentCell Is DataGridViewCheckBoxCell Then
            DataGridView1.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End If

    End Sub

    ''' <summary>
    ''' With several rows selected, offers to copy a value to all visible selected rows. For Obra
    ''' and Proyecto the new value is the opposite of the clicked cell's current state; for other
    ''' columns it is text typed into a box. Each assigned cell raises CellValueChanged, so a save
    ''' can run once per row.
    ''' </summary>
    Private Sub DataGridView1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown

        If e.ColumnIndex > 0 Then 'exclude autocounter column
            If UCase(DataGridView1.Columns(e.ColumnIndex).Name) = "OBRA" Or UCase(DataGridView1.Columns(e.ColumnIndex).Name) = "PROJECTE" Then
                'Preguntar si ponemos todas a lo mismo
                If e.RowIndex <> -1 Then

                    'pillamos el centinela del primero
                    Dim boldval As Boolean
                    ' An empty or DBNull cell counts as unchecked. Example: clicking an unchecked
                    ' cell with three rows selected checks all three.
                    If (DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value Is Nothing Or IsDBNull(DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value)) = False Then
                        If DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Value = "True" Then
                            boldval = True
                        Else
                            boldval = False
                        End If
                    Else
                        boldval = False
                    End If


                    Dim iRet As MsgBoxResult = Nothing
                    If DataGridView1.SelectedRows.Count > 1 Then
                        iRet = MsgBox("Aplicar a todos los registros seleccionados?", MsgBoxStyle.YesNo)
                        If iRet = MsgBoxResult.Yes Then
                            For i = 0 To DataGridView1.SelectedRows.Count - 1
                                If DataGridView1.SelectedRows(i).Visible Then
                                    DataGridView1.SelectedRows(i).Cells(e.ColumnIndex).Value = Not boldval
                                End If
                            Next
                        End If
                    End If
                End If

            Else
                Dim iRet As MsgBoxResult = Nothing
                If DataGridView1.SelectedRows.Count > 1 Then
                    iRet = MsgBox("Desea asignar un mismo valor a todos los registros seleccionados?", MsgBoxStyle.YesNo)
                    If iRet = MsgBoxResult.Yes Then
                        ' The typed value is stored as a string in every visible selected row of
                        ' the clicked column.
                        Dim Val = InputBox("Introduzca Valor.", "SIGOPRAM", "")
                        For i = 0 To DataGridView1.SelectedRows.Count - 1
                            If DataGridView1.SelectedRows(i).Visible Then
                                DataGridView1.SelectedRows(i).Cells(e.ColumnIndex).Value = Val
                            End If
                        Next
                    End If
                End If
            End If
        End If

    End Sub

End Class
