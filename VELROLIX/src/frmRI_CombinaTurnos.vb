' Lets the user choose irrigation programs, each a set of turns or of sectors shown as checkbox
' columns, and then run a pressure calculation, export an EPANET input file, or save the programs
' to the TAB_Programas_RI table. On load, and when the turn/sector option is clicked, a cProjecte
' is built for the network in m_aRed, the grid columns come from the project's turn or sector
' keys, and the rows come from stored programs filtered by S_T. GetENEscenarioFromGrid rewrites
' the nodes' EN_STATUS from the checked columns of the selected rows. The calculate and export
' handlers call it first and afterwards put back the RED nodes' statuses from the snapshot taken
' at load. Option Compare Text makes the string comparisons below, such as TIPUS = "RED",
' case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem

Public Class frmRI_CombinaTurnos
    ''' <summary>
    ''' Network name, which the caller must set before the form loads, because Load builds the
    ''' project from it and the SQL filters and the save use it.
    ''' </summary>
    Public m_aRed As String
    '
    Private m_oprojecte As cProjecte
    ''' <summary>
    ''' Snapshot of IDNode to EN_STATUS for every RED node as loaded. GetENEscenarioFromGrid
    ''' overwrites these statuses, and the calculate and export handlers restore them from here. Add
    ''' throws if two RED nodes share an IDNode.
    ''' </summary>
    Dim m_NodosRedEnStatusOrdic As New Dictionary(Of String, Double)
    '
    '
    Private Sub frmRI_CombinaTurnos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Clears the global reference so the next request creates a fresh form, then shows g_App
        ' again.
        theRICombinaTurnosForm.Dispose()
        theRICombinaTurnosForm = Nothing
        g_App.Visible = True
    End Sub
    '
    '
    Private Sub frmRI_CombinaTurnos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        '
        ' Leemos la red del Shape para crear el projecte
        Call g_oRegional.UpdateControlText("", Me)
        '
        ' carga el proyecto de turnos

        '
        If IsRedCompleja(m_aRed) Then
            ' The two constructions differ only in the fourth argument, which is chosen by
            ' IsRedCompleja.
            m_oprojecte = New cProjecte(g_oGlobals.sConnString, m_aRed, g_oGlobals, 3, True, False, False, True, False, Nothing, False, False)
        Else
            m_oprojecte = New cProjecte(g_oGlobals.sConnString, m_aRed, g_oGlobals, 1, True, False, False, True, False, Nothing, False, False)
        End If
        '
        For Each aNud As cNodos In m_oprojecte.lNodes.FindAll(Function(w) w.TIPUS = "RED")
            ' Taken once, at load; optTurnos_CheckedChanged rebuilds the project but does not
            ' refresh this snapshot.
            m_NodosRedEnStatusOrdic.Add(aNud.IDNode, aNud.EN_STATUS)
        Next
        '
        ' 
        ' Formatea grid
        Call FormataGrid(optSectores.Checked)
        '
        ' pasa los datos al datagrid
        Call FillGrid(optSectores.Checked)
        '
    End Sub
    '
    '
    Private Sub FormataGrid(bSectores As Boolean)
        '
        '
        Dim aList As List(Of String)
        ' In turn mode the columns come from dicTurnosNodes keys; in sector mode from
        ' dicSectoresNodes keys.
        If Not bSectores Then
            aList = m_oprojecte.dicTurnosNodes.Keys.ToList
        Else
            ' Invoked before dicSectoresNodes is read on the next line; keep that order.
            m_oprojecte.GetSectoresNodes("S")
            aList = m_oprojecte.dicSectoresNodes.Keys.ToList
        End If
        '
        With Me.DataGridView1
            .Columns.Clear()
            '
            ' creamos columna para el nombre
            Dim aColt As New DataGridViewTextBoxColumn
            ' The name column is always index 0; GetENEscenarioFromGrid and GetProgramasFromGrid
            ' rely on this, treating column 0 as the name and columns 1 onward as checkboxes.
            aColt.Name = "NOM"
            DataGridView1.Columns.Add(aColt)
            '
            ' sectores
            For Each aTurno As String In aList
                ' TIPO SI/NO
                Dim aColc As New DataGridViewCheckBoxColumn
                If bSectores Then
                    ' Column names are the prefix plus the key, e.g. key "3" gives "S3" or "T3".
                    ' FillGrid finds cells by the same name, and the readers strip the letters to
                    ' get the number back.
                    aColc.Name = "S" & aTurno  ' cabecera de la columna
                Else
                    aColc.Name = "T" & aTurno  ' cabecera de la columna
                End If
                aColc.Width = 40
                DataGridView1.Columns.Add(aColc)
                '
            Next
            '
        End With
    End Sub
    '
    '
    Private Sub FillGrid(bSectores As Boolean)
        '
        ' lee la TAB_ProgramasRI
        Dim aListPrograma As List(Of cTab_Programas_RI)
        ' Reads every stored program, then disposes the table object before the grid is filled.
        Dim aTabla As New cTab_Programas_RI(m_oprojecte.sConStringGeo)
        aListPrograma = aTabla.GetListOfElements()
        aTabla.Dispose()
        '
        Dim iRow As Integer = 0
        Dim a As List(Of cTab_Programas_RI)
        Dim aCabecera As String
        If bSectores Then
            ' Keeps only programs of the current mode; the letter matches the prefix used for the
            ' column names.
            a = aListPrograma.FindAll(Function(w) w.S_T = "S")
            aCabecera = "S"

        Else
            a = aListPrograma.FindAll(Function(w) w.S_T = "T")
            aCabecera = "T"
        End If

        ' All rows are added first; the next loop then fills them by position, so row i holds the
        ' i-th program of a.
        For Each aprograma As cTab_Programas_RI In a
            Me.DataGridView1.Rows.Add()
        Next
        '
        For Each aprograma As cTab_Programas_RI In a
            Dim aRow As DataGridViewRow = DataGridView1.Rows(iRow)
            For Each Turno As Integer In aprograma.lST
                ' Turn numbers with no matching column are skipped, e.g. a program with lST {2,7}
                ' when only T1..T5 exist checks only T2.
                If DataGridView1.Columns.Contains(aCabecera & Turno) Then
                    aRow.Cells(aCabecera & Turno).Value = True
                End If
            Next
            aRow.Cells("NOM").Value = aprograma.Nom
            iRow = iRow + 1
        Next
    End Sub
    '
    '
    Private Sub cmdCalcularPresiones_Click(sender As Object, e As EventArgs) Handles cmdCalcularPresiones.Click, DataGridView1.RowHeaderMouseDoubleClick
        '
        ' obtenemos programas seleccionados en el GRID
        ' ejemplo <<T1>>
        ' ejemplo   Dim aSTSql As String = "S_T = 'S' AND ( ST = 2 OR ST = 5) "
        ' y el nombre del Programa
        ' ejemplo Dim aNombre As String = Grid.selectedcell.row("Nom")
        '
        '
        Dim aSTSql As String = ""
        ' Fills aSTSql with the checked column numbers, one comma after each, e.g. "2,5," for T2
        ' and T5. It also sets node statuses and may turn selected cells into selected rows.
        GetENEscenarioFromGrid(aSTSql)
        ' Stops when, even after cells were promoted to rows, nothing is selected; the message was
        ' already shown.
        If Me.DataGridView1.SelectedRows.Count = 0 Then Exit Sub
        If aSTSql <> "" Then
            ' Drops the trailing comma ("2,5," becomes "2,5"); with nothing checked the string
            ' becomes "1=2" instead.
            aSTSql = Mid(aSTSql, 1, Len(aSTSql) - 1)
        Else
            aSTSql = "1=2"
        End If
        '
        'guardamos la red al proyecto dl ArcMap
        If gm_dicProjectes.ContainsKey(m_aRed) Then
            ' Stores this project under the network name, replacing any earlier entry, before the
            ' pressure calculation runs.
            gm_dicProjectes.Item(m_aRed) = m_oprojecte
        Else
            gm_dicProjectes.Add(m_aRed, m_oprojecte)
        End If
        Call NetClass_CalcurarPresionesEscenarioUser_(m_aRed, True, False)
        '
        '
        For Each aNod As cNodos In m_oprojecte.lNodes.FindAll(Function(w) w.TIPUS = "RED")
            ' Puts back the load-time statuses of RED nodes; Item throws if a RED node was not in
            ' the snapshot.
            aNod.EN_STATUS = m_NodosRedEnStatusOrdic.Item(aNod.IDNode)
        Next
        '
        Dim iTipoProyecto As ModVar.TipoProj = CInt(GetMetaRedInfo(UCase("Tipo_red"), m_aRed, False))  ' 20170511
        '
        FiltraLayerClear("NODOS")
        FiltraLayerClear("ARCOS")
        ' Interior networks filter both ARCOS and NODOS to this network. Otherwise the Nodos,
        ' Arcos and Parcelas filters are cleared and only ARCOS is filtered. Single quotes in the
        ' name are doubled for the SQL literal.
        If iTipoProyecto = TipoProj.Reg_Interior Then
            Call FiltraLayer("ARCOS", "AND", "ARCOS.RED='" & Replace(m_aRed, "'", "''") & "'")
            Call FiltraLayer("NODOS", "AND", "NODOS.RED='" & Replace(m_aRed, "'", "''") & "'")
            '
        Else
            FiltraLayerClear("Nodos")
            FiltraLayerClear("Arcos")
            FiltraLayerClear("Parcelas")
            Call FiltraLayer("ARCOS", "AND", "ARCOS.RED='" & Replace(m_aRed, "'", "''") & "'")
        End If
        '
        ' refrescamos la capa y mostramos el mapa 
        g_oGlobalsArcGis.oMxDoc.ActiveView.Refresh()
        '
    End Sub
    '
    '
    Private Sub GetENEscenarioFromGrid(Optional ByRef strST As String = "")
        '
        ' Devuelve los turnos y cadena que se puede utilizar al filtro del DataView
        ' ojo el sector/turno se asigna al Nodo
        '
        ' en el caso de que no haya fila seleccionada
        If Me.DataGridView1.SelectedRows.Count = 0 Then
            ' With no full row selected, every row holding a selected cell becomes selected, so
            ' clicking one checkbox picks its program.
            For Each aCell As DataGridViewCell In Me.DataGridView1.SelectedCells
                Dim aRowIndex As Integer = aCell.RowIndex
                Me.DataGridView1.Rows(aRowIndex).Selected = True
            Next
        End If
        '
        '
        If Me.DataGridView1.SelectedRows.Count >= 1 Then
            '
            Dim a As New List(Of String)
            '
            ' Estos son los nodos que no tuvieron sector
            m_oprojecte.lNodes.FindAll(Function(w) w.TIPUS <> "EB" And w.TIPUS <> "RED").ForEach(Sub(x) x.EN_STATUS = 0)
            ' Reset before applying columns: every node except EB and RED gets 0, then HID, VRP
            ' and VSC nodes get 1, overriding that 0.
            m_oprojecte.lNodes.FindAll(Function(s) s.TIPUS = "HID" Or s.TIPUS = "VRP" Or s.TIPUS = "VSC").ForEach(Sub(x) x.EN_STATUS = 1)
            ' procesamos turno a turno
            For Each aRow As DataGridViewRow In Me.DataGridView1.SelectedRows
                ' Starts at 1 to skip the NOM column.
                For iCol As Integer = 1 To Me.DataGridView1.Columns.Count - 1
                    Dim aColT As DataGridViewCheckBoxColumn = Me.DataGridView1.Columns(iCol)
                    ' Strips the prefix letters to recover the number, e.g. "S12" becomes "12",
                    ' which CInt below converts.
                    Dim iCabeceraDeColumna As String = Replace(Replace(aColT.Name, "T", ""), "S", "")
                    Dim aCell As DataGridViewCheckBoxCell = aRow.Cells(iCol)
                    ' Cells never set hold Nothing, which fails this test just like an unchecked
                    ' box.
                    If aCell.Value = True Then
                        ' Several selected rows checking the same column append its number more
                        ' than once.
                        strST = strST & iCabeceraDeColumna & ","
                        '
                        ' cremos turnos
                        If optSectores.Checked Then
                            ' ponermos los nodos de la red en su sector
                            m_oprojecte.lNodes.FindAll(Function(x) x.EN_STATUS <> -1).FindAll(Function(w) w.Sector = CInt(iCabeceraDeColumna)).ForEach(Sub(x) x.EN_STATUS = 1)
                            ' ponermos el resto de los nodos de la red en VRP
                            m_oprojecte.lNodes.FindAll(Function(w) w.TIPUS = "RED" And w.Sector <> CInt(iCabeceraDeColumna) And w.EN_STATUS <> -2).ForEach(Sub(x) x.EN_STATUS = -1)
                        Else
                            ' ponermos los nodos en sus Turnos
                            m_oprojecte.lNodes.FindAll(Function(x) x.EN_STATUS <> -1).FindAll(Function(w) w.TURNO = CInt(iCabeceraDeColumna)).ForEach(Sub(x) x.EN_STATUS = 1)
                            ' ponermos el resto de los nodos de la red en VRP
                            m_oprojecte.lNodes.FindAll(Function(w) w.TIPUS = "RED" And w.TURNO <> CInt(iCabeceraDeColumna) And w.EN_STATUS <> -2).ForEach(Sub(x) x.EN_STATUS = -1)
                        End If

                    End If
                Next
            Next
            '
            ' guardamos en el Proyecto del ArcMap
            g_oProjecte = m_oprojecte
            '
        Else
            MsgBox("No ha seleccionado ningun escenario. Selecione una o varias lineas de la tabla", MsgBoxStyle.Exclamation, "SIGOPRAM")
        End If
        '
    End Sub
    '
    '
    Private Function GetProgramasFromGrid() As List(Of cTab_Programas_RI)
        Dim aRet As New List(Of cTab_Programas_RI)
        '
        Dim iRow As Integer = 0
        For Each aRow As DataGridViewRow In DataGridView1.Rows
            ' Builds one program per grid row from the name cell and the checked columns.
            Dim aP As New cTab_Programas_RI
            iRow = iRow + 1
            For iCol As Integer = 0 To Me.DataGridView1.Columns.Count - 1
                If iCol = 0 Then
                    ' ID is the 1-based row position, not any ID read from the table.
                    aP.ID = iRow
                    aP.Nom = aRow.Cells(iCol).Value
                    aP.Red = m_aRed
                Else
                    Dim aColT As DataGridViewCheckBoxColumn = Me.DataGridView1.Columns(iCol)
                    Dim iCabeceraDeColumna As String = Replace(Replace(aColT.Name, "T", ""), "S", "")
                    Dim aCell As DataGridViewCheckBoxCell = aRow.Cells(iCol)
                    If aCell.Value = True Then
                        aP.lST.Add(iCabeceraDeColumna)
                    End If
                End If
            Next
            ' Rows with neither a name nor any checked column are dropped.
            If Not (aP.Nom = Nothing And aP.lST.Count = 0) Then
                aRet.Add(aP)
            End If
        Next
        Return aRet
    End Function
    '
    '
    Private Sub cmdSave_Click(sender As Object, e As EventArgs) Handles cmdSave.Click
        Dim aList As List(Of cTab_Programas_RI) = GetProgramasFromGrid()
        Dim aTypeProg As String
        ' The mode decides the S_T value; SaveAll replaces only the stored programs of this mode.
        If optSectores.Checked Then
            aTypeProg = "S"
        Else
            aTypeProg = "T"
        End If
        Call SaveAll(aList, m_aRed, aTypeProg)
    End Sub
    '
    '
    Public Function SaveAll(l As List(Of cTab_Programas_RI), aRed As String, TipoProg As String) As Boolean
        '
        ' guarda los Programas_RI
        g_oGlobalsArcGis.GetProjectFClasses(False)
        '
        If g_oGlobalsArcGis.oWorkspace Is Nothing Then
            g_oGlobalsArcGis.GetWorkspace(g_oGlobals.sGeoPath)
        End If
        ' Local database workspaces get the "Delete * from" form; other workspaces get standard
        ' DELETE syntax.
        If g_oGlobalsArcGis.oWorkspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
            ' Every stored program of this network and mode is removed before reinsertion, so a
            ' save replaces the whole set.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete * from TAB_Programas_RI Where Red='" & Replace(aRed, "'", "''") & "' and S_T='" & Replace(TipoProg, "'", "''") & "'")
        Else
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Delete from TAB_Programas_RI Where Red='" & Replace(aRed, "'", "''") & "'  and S_T='" & Replace(TipoProg, "'", "''") & "'")
        End If
        '
        ' 
        ' grabar info en geodatabase
        Dim oCursor As ICursor
        Dim oFeatBuf As IRowBuffer
        '
        Dim iLay As Integer
        '
        Dim pTable As ITable
        ' Insert(True) below opens a buffered insert cursor; rows reach the table on Flush.
        pTable = g_oGlobalsArcGis.GetTableFromGeoDataBase(g_oGlobals.sGeoPath, "TAB_Programas_RI")
        '
        oCursor = pTable.Insert(True)
        '
        Dim pfeature As ICursor
        pfeature = pTable.Insert(True)
        '
        For Each aPRI As cTab_Programas_RI In l
            ' One table row per checked turn, e.g. program 2 "Noche" with turns 1 and 4 writes two
            ' rows sharing ID 2. A program with no turns writes nothing.
            For Each Turno As Integer In aPRI.lST
                oFeatBuf = pTable.CreateRowBuffer
                oFeatBuf.Value(oFeatBuf.Fields.FindField("ID")) = aPRI.ID
                oFeatBuf.Value(oFeatBuf.Fields.FindField("Nom")) = aPRI.Nom
                oFeatBuf.Value(oFeatBuf.Fields.FindField("RED")) = aRed
                oFeatBuf.Value(oFeatBuf.Fields.FindField("TURNO")) = Turno
                oFeatBuf.Value(oFeatBuf.Fields.FindField("S_T")) = TipoProg
                oCursor.InsertRow(oFeatBuf)
            Next
        Next
        ' Writes the buffered rows before the cursors are released.
        oCursor.Flush()
        If Runtime.InteropServices.Marshal.IsComObject(oCursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(oCursor)
        If Runtime.InteropServices.Marshal.IsComObject(pfeature) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(pfeature)
        '
        Return True  ' not cancel
    End Function
    '
    '
    Private Sub DataGridView1_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        '
    End Sub
    '
    ' lanzarEpanet
    Private Sub cmdExportEPANET_Click(sender As Object, e As EventArgs) Handles cmdExportEPANET.Click
        '
        Dim aSTSql As String = ""
        ' Applies the selected scenario to node statuses. Unlike the calculate handler, this does
        ' not stop when no row is selected.
        GetENEscenarioFromGrid(aSTSql)
        '
        g_oProjecte = m_oprojecte
        Dim m_oSimulador As New cSimulador(g_oProjecte)
        ' The input file goes to sSimulPath\sSimulName\EPANET\ENet.inp.
        g_oGlobals.sENNetFile = g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\EPANET\" & "ENet.inp"
        ' Sets the settings written to the file: VRP nodes get PMin, CRC and VSP nodes get HMax.
        g_oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "VRP").ForEach(Sub(s) s.EN_Setting = s.PMin)
        g_oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "CRC").ForEach(Sub(s) s.EN_Setting = s.HMax)
        g_oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "VSP").ForEach(Sub(s) s.EN_Setting = s.HMax)
        Dim lCEmi As New List(Of KeyValuePair(Of cNodos, Object))
        ' EMI nodes left at status 0 (outside the chosen turns) have their C saved before it is
        ' zeroed on the next line. The loop after the write puts C back.
        g_oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "EMI" And w.EN_STATUS = 0).ForEach(Sub(x) lCEmi.Add(New KeyValuePair(Of cNodos, Object)(x, x.C)))
        g_oProjecte.lNodes.FindAll(Function(w) w.TIPUS = "EMI" And w.EN_STATUS = 0).ForEach(Sub(x) x.C = 0)

        Dim strHeadLoss As String = g_oProjecte.sHeadLossformula
        Dim dPctPerdSing As Object = g_oProjecte.GetMeta(m_aRed).dPercentPerdSing
        '
        If m_oSimulador.WriteENetInputFile(g_oGlobals.sENNetFile, g_oProjecte.lNodes.Find(Function(w) w.TIPUS = "RES"), True, cSimulador.Tipo_DemandaINPFile.User, True, 0,
                                           strHeadLoss, dPctPerdSing, Nothing, True, True, True, False) Then
            ' Launches EPANET on the written file only when writing succeeds; style 2 is minimized
            ' with focus.
            Shell(g_oGlobals.sEpanetPath & " """ & g_oGlobals.sENNetFile & """", 2)
        End If
        For Each aPar As KeyValuePair(Of cNodos, Object) In lCEmi
            aPar.Key.C = aPar.Value
        Next
        ' Restores RED node statuses from the load-time snapshot, as the calculate handler does.
        For Each aNod As cNodos In m_oprojecte.lNodes.FindAll(Function(w) w.TIPUS = "RED")
            aNod.EN_STATUS = m_NodosRedEnStatusOrdic.Item(aNod.IDNode)
        Next
    End Sub
    '
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '
        Dim oFilterOr As IQueryFilter = New QueryFilterClass()
        ' Selects this network's node features for update.
        oFilterOr.WhereClause = "Nodos.red='" & Replace(m_oprojecte.sRED, "'", "''") & "'"
        '
        Dim cursor As ESRI.ArcGIS.Geodatabase.IFeatureCursor = g_oGlobalsArcGis.oNodFClass.Update(oFilterOr, False)
        Dim oFeature As IFeature = cursor.NextFeature
        Do Until oFeature Is Nothing
            Dim sID_Node As String = CStr(oFeature.Value(oFeature.Fields.FindField("idNode")))
            Dim sTipus As String = CStr(oFeature.Value(oFeature.Fields.FindField("TIPUS")))
            ' Reservoir nodes keep their stored status.
            If sTipus <> "RES" Then
                Dim aNudo As cNodos = m_oprojecte.GetNodo(sID_Node)
                ' Outside interior projects, HID nodes are always written as 1; every other node
                ' gets the project's current status.
                If Not m_oprojecte.iTipoProj = cProjecte.Tipo_Reg.Reg_Interior And aNudo.TIPUS = "HID" Then
                    oFeature.Value(oFeature.Fields.FindField("EN_Status")) = 1
                Else
                    oFeature.Value(oFeature.Fields.FindField("EN_Status")) = aNudo.EN_STATUS
                End If
                '
                cursor.UpdateFeature(oFeature)
            End If
            oFeature = cursor.NextFeature()
        Loop
        '
        ' calcula presiones
        Call NetClass_CalcurarPresionesEscenarioUser_(m_oprojecte.sRED, True, True)
        g_CreateEnetInputFile = False
        '
        If Runtime.InteropServices.Marshal.IsComObject(cursor) Then Runtime.InteropServices.Marshal.FinalReleaseComObject(cursor)
    End Sub
    '
    Private Sub optTurnos_CheckedChanged(sender As Object, e As EventArgs) Handles optTurnos.MouseClick, optSectores.MouseClick
        '
        ' cargamos el proyecto    "TURNO" nodos del Tipo "DEM" o "EMI" y si Sectorización sus consumos se reasignan a ID_SECTOR
        ' esto viene del estudio hidraulico
        If IsRedCompleja(m_aRed) Then
            ' Handles MouseClick rather than CheckedChanged, so only a mouse click rebuilds the
            ' project and grid. The grid is rebuilt in whichever mode is now checked.
            m_oprojecte = New cProjecte(g_oGlobals.sConnString, m_aRed, g_oGlobals, 3, True, False, False, True, False, Nothing, False, False)
        Else
            m_oprojecte = New cProjecte(g_oGlobals.sConnString, m_aRed, g_oGlobals, 1, True, False, False, True, False, Nothing, False, False)
        End If
        '
        ' Formatea grid
        Call FormataGrid(optSectores.Checked)
        '
        ' pasa los datos al datagrid
        Call FillGrid(optSectores.Checked)
        '
    End Sub

    
End Class
