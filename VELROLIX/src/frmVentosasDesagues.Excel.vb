' Handles the Excel and terrain-model parts of the form: choosing an Excel sheet, reading air
' valves, drains and generic elements from a sheet or table into lists, sizing the drains of the
' selected branches and saving them, and picking or clearing the elevation raster used for
' profiles. The sheet picker stores the folder and sheet name in m_xlsPath and m_xlsHoja for use
' elsewhere in the form. The readers check columns first, then walk a cursor row by row and sort
' each row by its Tipo value. Option Compare Text makes every string "=" and "<>" below
' case-insensitive, including those inside lambdas.
Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.ADF

Partial Public Class frmVentosasDesagues
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared by both radio buttons, so it recomputes all three states from the current checkboxes
    ''' instead of relying on which button fired; Excel import can only be enabled when the "Si"
    ''' option is checked.
    ''' </summary>
    Private Sub optUbicaVDNo_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        optUbicaVDSi.CheckedChanged, optUbicaVDNo.CheckedChanged

        chkImportarExcel.Enabled = optUbicaVDSi.Checked
        Label26.Visible = chkImportarExcel.Checked
        chkAddElementos.Enabled = chkExportExcel.Checked
    End Sub

    Private Sub CheckBox1_CheckedChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUbicaNodos.CheckedChanged

    End Sub

    Private Sub chkImportEjeM_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkImportEjeM.CheckedChanged

    End Sub

    Private Sub Label25_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label25.Click

    End Sub

    ''' <summary>
    ''' Opens the ArcGIS catalog dialog filtered to tables, with a single selection.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectXls.Click

        Dim pGxDialog As IGxDialog
        Dim pGxObjs As IEnumGxObject = Nothing
        Dim pGxObj As IGxObject

        pGxDialog = New GxDialog
        pGxDialog.AllowMultiSelect = False
        Dim objFilter As IGxObjectFilter = Nothing

        objFilter = New GxFilterTables

        pGxDialog.ObjectFilter = objFilter
        pGxDialog.Title = "Select Excel 2003 File"

        ' Parent handle 0; a cancelled dialog leaves either no enumerator or an empty one, and
        ' both cases exit below without touching the form fields.
        pGxDialog.DoModalOpen(0, pGxObjs)

        If pGxObjs Is Nothing Then Exit Sub

        pGxObj = pGxObjs.Next

        If pGxObj Is Nothing Then Exit Sub

        Dim sName = pGxObj.BaseName
        ' Cuts the base name and the one separator before it off the full name. Example:
        ' "C:\d\f.xls\Hoja1" (16 chars) with base name "Hoja1" (5) keeps Mid(…, 1, 10) =
        ' "C:\d\f.xls". String.Count here counts characters, the same as Length.
        Dim sPath As String = Mid(pGxObj.FullName, 1, pGxObj.FullName.Count - sName.Count - 1)

        txtExcelPath.Text = pGxObj.FullName
        m_xlsPath = sPath
        m_xlsHoja = sName

    End Sub

    ''' <summary>
    ''' Opens the workbook through the OLE DB Excel workspace factory, checks that every column in
    ''' m_lExcelFields exists, then reads every row and appends it to one of the three
    ''' caller-supplied lists, chosen by Tipo. The lists must already exist and are only appended
    ''' to, never cleared. Returns False on an open failure, a missing column or a bad row; in the
    ''' last case the lists keep the rows read before the failure.
    ''' </summary>
    Public Function ReadPTPerfilExcelTable(ByVal thexlsPath As String, ByVal TableName As String,
                                           ByRef lV As List(Of cVentosas),
                                           ByRef lD As List(Of cDesagues),
                                           ByRef lEG As List(Of cElementosGenericos)) As Boolean

        Dim sError As String
        Dim sConcatFieldNameList As String = ""
        Dim pWSFact As IWorkspaceFactory
        Dim pWs As IWorkspace
        Dim pFWs As IFeatureWorkspace
        Dim pTb As ITable
        Dim bError As Boolean
        Dim pCursor As ICursor
        Dim pFields As IFields
        Dim pRow As IRow

        Dim sFieldName As String
        Dim lRecord As Integer

        Try
            ' Created by ProgID, so a missing provider fails here and is reported with a message
            ' by the Catch below.
            pWSFact = CreateObject("esriDataSourcesOleDB.ExcelWorkspaceFactory")

            'Open the Excel workspace as an OLE DB Workspace:
            pWs = pWSFact.OpenFromFile(thexlsPath, 0)
            pFWs = pWs 'Cast for access to FeatureWorkspace

            ' TableName is the sheet to read inside the workbook.
            pTb = pFWs.OpenTable(TableName)

        Catch ex As Exception
            MsgBox(ex.Message + vbNewLine + ex.StackTrace)
            Return False
        End Try

        ' Collects every missing column before reporting so the user sees them all at once.
        ' IDRamal and Ramal stand in for each other. With only Ramal present, the IDRamal check
        ' passes because Ramal exists. With neither present, both names are listed.
        bError = False
        For Each sFieldName In m_lExcelFields
            If pTb.FindField(sFieldName) = -1 Then
                'Provem amb nom de camp "equivalent"

                If (sFieldName = "IDRamal" Or sFieldName = "Ramal") Then
                    If (sFieldName = "IDRamal" And pTb.FindField("Ramal") = -1) Then
                        sConcatFieldNameList = sConcatFieldNameList + "[" + sFieldName + "]" + vbNewLine
                        bError = True
                    End If
                    If (sFieldName = "Ramal" And pTb.FindField("IDRamal") = -1) Then
                        sConcatFieldNameList = sConcatFieldNameList + "[" + sFieldName + "]" + vbNewLine
                        bError = True
                    End If
                Else
                    sConcatFieldNameList = sConcatFieldNameList + "[" + sFieldName + "]" + vbNewLine
                    bError = True
                End If
            End If
        Next

        If bError Then
            MsgBox("Tabla con estructura incorrecta! Columnas en falta:" + sConcatFieldNameList)
            Return False
        End If

        ' sfieldname2 and lRec exist only for the error message. lRec is raised before each row,
        ' so the first data row is reported as 2, counting the header row as 1.
        Dim sfieldname2 = ""
        Dim lRec = 1

        Try
            pCursor = pTb.Search(Nothing, False)
            pRow = pCursor.NextRow
            Dim iFi_Red As Integer = pRow.Fields.FindField("red")
            Dim iFi_Tipo As Integer = pRow.Fields.FindField("Tipo")
            Dim iFi_pk As Integer = pRow.Fields.FindField("pk")
            Dim iFi_Obs As Integer = pRow.Fields.FindField("Obs")
            Dim iFi_DN As Integer = pRow.Fields.FindField("DN")
            Dim iFi_PN As Integer = pRow.Fields.FindField("PN")
            Dim iFi_Prop2 As Integer = pRow.Fields.FindField("Prop2")
            Dim iFi_Prop3 As Integer = pRow.Fields.FindField("Prop3")
            Dim iFi_Prop4 As Integer = pRow.Fields.FindField("Prop4")

            While Not pRow Is Nothing

                lRec = lRec + 1

                sfieldname2 = "Red"
                ' Concatenating with "" turns a null cell into an empty string. sfieldname2 is set
                ' before each read so the Catch can name the failing column.
                Dim sRed As String = pRow.Value(iFi_Red) & ""

                sfieldname2 = "Tipo"
                Dim sTipo As String = pRow.Value(iFi_Tipo) & ""

                sfieldname2 = "pk"
                ' Unlike the text columns, pk is converted straight to Double, so an empty or
                ' non-numeric cell raises here and is reported under [pk].
                Dim dPK As Double = pRow.Value(iFi_pk)

                sfieldname2 = "Obs"
                Dim sObs As String = pRow.Value(iFi_Obs) & ""

                sfieldname2 = "DN"
                Dim sDN As String = pRow.Value(iFi_DN) & ""

                sfieldname2 = "PN"
                Dim sPN As String = pRow.Value(iFi_PN) & ""

                sfieldname2 = "Prop2"
                Dim sProp2 As String = pRow.Value(iFi_Prop2) & ""

                sfieldname2 = "Prop3"
                Dim sProp3 As String = pRow.Value(iFi_Prop3) & ""

                sfieldname2 = "Prop4"
                Dim sProp4 As String = pRow.Value(iFi_Prop4) & ""

                Dim iIDRamal As Integer

                ' A numeric IDRamal column is preferred. Otherwise the branch name in Ramal is
                ' matched against m_lTabRamals, case-insensitively because of Option Compare Text.
                If (Not pRow.Fields.FindField("IDRamal") = -1) Then
                    'Provo amb codi modern de camp "IDRamal" (no "Ramal" com a FP's).
                    iIDRamal = pRow.Value(pRow.Fields.FindField("IDRamal"))
                Else
                    'Assegura't que existeix en castellano!!!!!!!!!!
                    sfieldname2 = "Ramal"
                    Dim sRamal As String = pRow.Value(pRow.Fields.FindField("Ramal"))
                    Dim oTabRamal As cTab_Ramals = m_lTabRamals.Find(Function(o) o.NomRamal = sRamal)
                    'Si som aquí és que el camp "Ramal" (no "IDRamal") és correcte, i l'ha d'invent? dins de la DB

                    'inexistent o no es troba
                    ' An unknown name leaves oTabRamal Nothing, and the import stops here, reported under [Ramal].
                    iIDRamal = oTabRamal.IDRamal
                End If

                ' "V" and "D" (either case) become air valves and drains. Any other value,
                ' including an empty one, becomes a generic element, with the Tipo text stored as
                ' PROP1. DN and PN are kept only for valves and drains, and Prop2 to Prop4 only
                ' for generic elements.
                If sTipo = "V" Then
                    Dim oV As New cVentosas
                    oV.IDRamal = iIDRamal
                    oV.Red = sRed
                    oV.pK = dPK
                    oV.Obs = sObs
                    oV.DN = sDN
                    oV.PN = sPN
                    lV.Add(oV)

                ElseIf sTipo = "D" Then
                    Dim oV As New cDesagues
                    oV.IDRamal = iIDRamal
                    oV.Red = sRed
                    oV.pK = dPK
                    oV.Obs = sObs
                    oV.DN = sDN
                    oV.PN = sPN
                    lD.Add(oV)

                Else
                    Dim oEG As New cElementosGenericos
                    oEG.IDRamal = iIDRamal
                    oEG.Red = sRed
                    oEG.pK = dPK
                    oEG.Obs = sObs

                    ' Each PROP key is added or overwritten, so the result is the same whether or
                    ' not the new object's dicProps already holds that key.
                    Dim id As Object = "PROP1"
                    If Not oEG.dicProps.ContainsKey(id) Then
                        oEG.dicProps.Add(id, sTipo)
                    Else : oEG.dicProps(id) = sTipo
                    End If
                    id = "PROP2"
                    If Not oEG.dicProps.ContainsKey(id) Then
                        oEG.dicProps.Add(id, sProp2)
                    Else : oEG.dicProps(id) = sProp2
                    End If

                    id = "PROP3"
                    If Not oEG.dicProps.ContainsKey(id) Then
                        oEG.dicProps.Add(id, sProp3)
                    Else : oEG.dicProps(id) = sProp3
                    End If
                    id = "PROP4"
                    If Not oEG.dicProps.ContainsKey(id) Then
                        oEG.dicProps.Add(id, sProp4)
                    Else : oEG.dicProps(id) = sProp4
                    End If

                    lEG.Add(oEG)
                End If
                pRow = pCursor.NextRow
            End While

            ' Releases the COM objects so the workbook is not held open after the import. pRow is
            ' Nothing once the loop ends, which the last check allows for.
            If System.Runtime.InteropServices.Marshal.IsComObject(pWs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pWs)
            If System.Runtime.InteropServices.Marshal.IsComObject(pFWs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFWs)
            If System.Runtime.InteropServices.Marshal.IsComObject(pTb) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pTb)
            If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
            If Not pRow Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pRow) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRow)

            Return True

        Catch ex As Exception

            ' lRec and sfieldname2 hold the row and column being read when the exception occurred.
            ' The same COM objects are then released before returning False.
            MessageBox.Show("Error en fichero Excel en línea " & lRec & ", campo [" + sfieldname2 + "]", "SIGOPRAM", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If System.Runtime.InteropServices.Marshal.IsComObject(pWs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pWs)
            If System.Runtime.InteropServices.Marshal.IsComObject(pFWs) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pFWs)
            If System.Runtime.InteropServices.Marshal.IsComObject(pTb) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pTb)
            If System.Runtime.InteropServices.Marshal.IsComObject(pCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCursor)
            If Not pRow Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(pRow) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pRow)
            Return False
        End Try
    End Function

    Private Sub Button1_Click_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Lists the columns the import expects. The reader accepts a row when IDRamal or Ramal is
        ' present.
        MsgBox("Estructura de campos del fichero de importación:" + vbNewLine +
               "[IDRamal] y/o [Ramal]" + vbNewLine +
               "[Red]" + vbNewLine +
               "[Pk]" + vbNewLine +
               "[Tipo] ('V'=Ventosa, 'D'=Desague, u otro para [Prop1] de Elemento Genérico)" + vbNewLine +
               "      Nota: Si [Prop1]='EST' generará elemento en la capa Estaciones)" + vbNewLine +
               "[Obs]" + vbNewLine +
               "[DN]" + vbNewLine +
               "[PN]" + vbNewLine +
               "[Prop2]" + vbNewLine +
               "[Prop3]" + vbNewLine +
               "[Prop4]",
               MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    Private Sub cmdPerfilesTrans_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Acts as a toggle on thePerfilesTransForm. When no reference is held, it creates the profile
    ''' form, passes m_aRed and shows it owned by the ArcMap window through the wrapper and
    ''' SetWindowLong. When one is held, it only drops the reference, so the next call creates a new
    ''' form.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'Cridem el formulari de gestioó de perfils
        If thePerfilesTransForm Is Nothing Then
            thePerfilesTransForm = New frmPerfilesTrans
            thePerfilesTransForm.m_aRed = m_aRed
            thePerfilesTransForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            SetWindowLong(thePerfilesTransForm.Handle.ToInt32, SetWindowLongConsts.GWL_HWNDPARENT, g_App.hWnd)
        Else : thePerfilesTransForm = Nothing
        End If

    End Sub

    Private Sub cbxPK_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub optImportTop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles optImportTop.CheckedChanged

    End Sub

    ''' <summary>
    ''' Sizes the drains of the branches selected in lstRamales and saves them.
    ''' </summary>
    Private Sub Button2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            ' The thread culture is switched to comma decimals and dot grouping, and it stays that
            ' way after this method returns.
            Dim theNewCinfo As System.Globalization.CultureInfo = _
            DirectCast(System.Windows.Forms.Application.CurrentCulture.Clone(), System.Globalization.CultureInfo)
            theNewCinfo.NumberFormat.NumberDecimalSeparator = ","
            theNewCinfo.NumberFormat.NumberGroupSeparator = "."
            System.Threading.Thread.CurrentThread.CurrentCulture = theNewCinfo

            ' Loads every drain of network m_aRed from the geodatabase at g_oGlobals.sGeoPath.
            Dim oDes As New cDesagues(g_oGlobals.sGeoPath)
            Dim lD As List(Of cDesagues) = oDes.GetListOfDesagues(m_aRed)

            ' Dots are replaced by commas to match the comma-decimal culture set above, so "2.5"
            ' becomes "2,5" and converts to 2.5. Text that is not a number raises and goes to the
            ' Catch.
            Dim dRad As Double = Replace(txtRadioVentosa.Text, ".", ",")

            Dim sRED As String = m_oProjecte.sRED
            Dim oPerfilSelect As New cPerfilesL(m_oProjecte)

            For Each oRamal As cTab_Ramals In lstRamales.SelectedItems
                Dim ID As Integer = oRamal.IDRamal
                Dim oLDes As New List(Of cDesagues)
                oLDes.AddRange(lD.FindAll(Function(oD As cDesagues) oD.IDRamal = ID)) 'Desaues seleccionades !!!

                'Si son del mismo projecto, en principio, las tenemos todas en memoria, de modo que podremos alterar
                'las ventosas de AA, y grabarlas con el método que luego utilizaremos para grabar el QT

            Next

            'Just assign tab values !!!!
            Dim oTabDes As New cTab_Desagues
            ' The drain sizing table is read once and passed to each sizing call together with the
            ' project arcs.
            Dim oLTabDesagues = oTabDes.GetListOfTab_Desagues()
            ' Only the drains on the selected branches are sized.
            Dim lRamalesSel As List(Of cTab_Ramals) = lstRamales.SelectedItems.Cast(Of cTab_Ramals).ToList
            For Each oDesague As cDesagues In lD.FindAll(Function(F) lRamalesSel.Exists(Function(R) R.IDRamal = F.IDRamal))
                oDesague.DimensionaDesague(m_oProjecte.lArcos, oLTabDesagues)
            Next

            ' Saving comes after the loop so that the sized drains are written with their new sizes
            ' in one call; the drains of the other branches keep their stored values.
            g_oGlobalsArcGis.SaveDesagues(lD, m_oProjecte.sRED, lRamalesSel, True)

            MsgBox("Dimensionamiento de desagües concluido", MsgBoxStyle.Information, "SIGOPRAM")


        Catch ex As Exception
            ' Every failure, whether in the conversion, the loading, the sizing or the saving,
            ' gives this same message, without details.
            MsgBox("Error al dimesionar desagües", MsgBoxStyle.Exclamation, "SIGOPRAM")

        End Try

    End Sub

    ''' <summary>
    ''' Adds three sample elements (valve, drain, generic) to the branch whose IDRamal is 1, using
    ''' 101, 202 and 303 as the third argument. If there is no such branch, oRam is Nothing when it
    ''' is passed on.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim oPro As cProjecte = m_oProjecte
        Dim oRam As cTab_Ramals = oPro.lTab_Ramals.Find(Function(w) w.IDRamal = 1)


        g_oGlobalsArcGis.AddElementoPerfilPlanta(oPro, oRam, 101, cGlobalsArcMap.tipoElementPerfilPlanta.Ventosa, "Tipo", "Label", "")
        g_oGlobalsArcGis.AddElementoPerfilPlanta(oPro, oRam, 202, cGlobalsArcMap.tipoElementPerfilPlanta.Desague, "Tipo", "Label", "")

        g_oGlobalsArcGis.AddElementoPerfilPlanta(oPro, oRam, 303, cGlobalsArcMap.tipoElementPerfilPlanta.ElementoGenerico, "AA", "BB", "")

    End Sub

    ''' <summary>
    ''' Reads every row of pTable into generic elements and skips rows whose Tipo is V, D or S in
    ''' any case. Columns are checked row by row. A missing Tipo, pk or Red column, or a missing or
    ''' unknown branch, shows a message and returns Nothing. Any exception also ends in Nothing,
    ''' since the Catch leaves the function without a Return.
    ''' </summary>
    Public Function GetListOfElementsGenericsFromTable(ByVal pTable As ITable, ByVal sRed As String,
                    Optional ByRef ltabRamals As List(Of cTab_Ramals) = Nothing) As List(Of cElementosGenericos)
        'Returns all values of this elementoGenerico table in app memory
        Dim oEG As cElementosGenericos
        Dim lEGs As New List(Of cElementosGenericos)
        Try

            Dim pSCursor As ICursor = pTable.Search(Nothing, False)
            Dim pRow As IRow = pSCursor.NextRow
            Dim iFi As Integer 'Field index
            While Not pRow Is Nothing
                oEG = New cElementosGenericos

                'Obtain the ItemType
                Dim sItemtype As String
                iFi = pRow.Fields.FindField("Tipo")
                ' A null Tipo cannot be assigned to the String and raises, ending in the Catch.
                If Not iFi = -1 Then sItemtype = pRow.Value(iFi) Else MsgBox("Campo [Tipo] no encontrado", MsgBoxStyle.Critical, "SIGOPRAM") : Return Nothing

                If sItemtype <> "V" And sItemtype <> "D" And sItemtype <> "S" Then

                    'To add a new ElementoGenerico (tipo="F,C,N,J,T,M,G,E,H,X,Y,Z,do,ds,A)
                    oEG.Red = sRed

                    'Get IDRamal and update class value. If no ramal is specified we will pass only
                    '"red" and an ItemType for configuration <> .V and <> .D
                    iFi = pRow.Fields.FindField("IDRamal")
                    ' IDRamal is taken as stored. Without it, the branch name in Ramal is looked
                    ' up in ltabRamals.
                    If Not iFi = -1 Then
                        oEG.IDRamal = pRow.Value(iFi)
                    Else
                        'Try to get the Ramal Name and find the IDRamal assigned to it
                        iFi = pRow.Fields.FindField("Ramal")

                        If Not iFi = -1 Then
                            'Ramal name provided (in cataln)!!!!!!!!!!!! "Ramal" en castellano suele ser

                            'How to find, using an inner class the corresponding Ramal from its name
                            Dim sRamalName As String = pRow.Value(iFi)
                            ' ltabRamals is needed only on this path. If it was not passed, Find
                            ' is called on Nothing and the call ends in the Catch.
                            Dim oTabRamal As cTab_Ramals = ltabRamals.Find(Function(w) w.NomRamal = sRamalName)

                            'Now try to get the ramal
                            If Not oTabRamal Is Nothing Then
                                oEG.IDRamal = oTabRamal.IDRamal
                            Else
                                MsgBox("Nombre de ramal (" & sRamalName & ") desconocido.", MsgBoxStyle.Critical, "SIGOPRAM")
                                Return Nothing
                            End If
                        Else
                            MsgBox("Campo [IDRamal] o [Ramal] no encontrad.o", MsgBoxStyle.Critical, "SIGOPRAM")
                            Return Nothing
                        End If
                    End If

                    iFi = pRow.Fields.FindField("pk")
                    ' pk is converted directly, so a null or non-numeric value raises and ends in
                    ' the Catch.
                    If Not iFi = -1 Then oEG.pK = pRow.Value(iFi) Else MsgBox("Campo [pk] no encontrado", MsgBoxStyle.Critical, "SIGOPRAM") : Return Nothing

                    iFi = pRow.Fields.FindField("Red")
                    If Not iFi = -1 Then oEG.Red = pRow.Value(iFi) & "" Else MsgBox("Campo [Red] no encontrado", MsgBoxStyle.Critical, "SIGOPRAM") : Return Nothing

                    ' The indexer adds PROP1 or overwrites it, so no ContainsKey check is needed
                    ' here.
                    oEG.dicProps("PROP1") = sItemtype

                    iFi = pRow.Fields.FindField("PROP2")
                    ' The key is ensured first so the assignment works either way. A missing
                    ' column gives an empty property rather than an error, unlike pk and Red.
                    If Not oEG.dicProps.ContainsKey("PROP2") Then oEG.dicProps.Add("PROP2", "")
                    If Not iFi = -1 Then oEG.dicProps("PROP2") = pRow.Value(iFi) & "" Else oEG.dicProps("PROP2") = ""

                    iFi = pRow.Fields.FindField("PROP3")
                    If Not oEG.dicProps.ContainsKey("PROP3") Then oEG.dicProps.Add("PROP3", "")
                    If Not iFi = -1 Then oEG.dicProps("PROP3") = pRow.Value(iFi) & "" Else oEG.dicProps("PROP3") = ""

                    iFi = pRow.Fields.FindField("PROP4")
                    If Not oEG.dicProps.ContainsKey("PROP4") Then oEG.dicProps.Add("PROP4", "")
                    If Not iFi = -1 Then oEG.dicProps("PROP4") = pRow.Value(iFi) & "" Else oEG.dicProps("PROP4") = ""

                    iFi = pRow.Fields.FindField("Obs")
                    ' Obs is optional in the same way and defaults to an empty string.
                    If Not iFi = -1 Then oEG.Obs = pRow.Value(iFi) & "" Else oEG.Obs = ""

                    lEGs.Add(oEG)
                End If

                pRow = pSCursor.NextRow
            End While
            ' Only the cursor is released; pTable belongs to the caller.
            If System.Runtime.InteropServices.Marshal.IsComObject(pSCursor) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pSCursor)

            Return lEGs

        Catch ex As Exception
            ' Clearing both locals means the function returns Nothing, the same result the caller
            ' sees for the earlier failures.
            oEG = Nothing
            lEGs = Nothing
            MessageBox.Show("Could not recover the Elementos Genericos list from Excel: " _
                            & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try
    End Function


    Private Sub txtExcelPath_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtExcelPath.TextChanged

    End Sub

    ''' <summary>
    ''' Lets the user pick an elevation raster, loads it as the "MDT_Perfiles" layer and stores its
    ''' path and raster in oTab_PerfilConfig.
    ''' </summary>
    Private Sub cmdMDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMDT.Click
        Dim sPath As String
        Dim sFileName As String
        Try
            Dim pGxObj As IGxObject = GetGxLayerGxDialog(g_oRegional.GetRegionalText("frmPreferencias.cmdMDTDialog", _
                                                "", "", "", "Seleccione Modelo Digital de Elevaciones"), 4)

            If pGxObj Is Nothing Then Exit Sub

            sPath = pGxObj.Parent.FullName
            sFileName = pGxObj.BaseName

            Dim sfilename2 = pGxObj.FullName
            ' Takes what is left of the full name after the parent path, the base name and one
            ' separator. Example: parent "C:\mdt" (6), name "dem" (3), full name "C:\mdt\dem.tif"
            ' (14) gives Right(…, 4) = ".tif".
            Dim sTable As String = Microsoft.VisualBasic.Right(sfilename2, Len(sfilename2) - Len(sPath) - Len(sFileName) - 1)

            Dim iRasterDataSet As IRasterDataset = MODGIS_F.GetRasterDataset(sPath, sFileName, sTable)

            ' The form text and oTab_PerfilConfig change only when a dataset was opened, so a
            ' failed open keeps the previous raster.
            If Not iRasterDataSet Is Nothing Then
                g_oGlobalsArcGis.LoadRasterLayer(g_oGlobalsArcGis.oMxDoc, g_oGlobals.sSimulName,
                                        iRasterDataSet, "MDT_Perfiles", 99)
                txtMDT.Text = pGxObj.FullName

                oTab_PerfilConfig.sMDT = sfilename2
                oTab_PerfilConfig.oMDT_ = iRasterDataSet.CreateDefaultRaster
            End If


        Catch ex As Exception
            MsgBox(ex.Message + ex.StackTrace)
        End Try


    End Sub

    Private Sub lstRamales_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstRamales.MouseDoubleClick

    End Sub

    ''' <summary>
    ''' Flips between the two list orderings and rebuilds the form with the new order.
    ''' </summary>
    Private Sub CheckBox1_CheckedChanged_2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        m_OrderByNombre = Not m_OrderByNombre
        SetUpForm(m_aRed, m_OrderByNombre)

    End Sub

    ''' <summary>
    ''' Clears the path and the raster so that oTab_PerfilConfig holds no elevation model, matching
    ''' the emptied text box.
    ''' </summary>
    Private Sub cmdEliminaMDT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEliminaMDT.Click
        txtMDT.Text = Nothing
        oTab_PerfilConfig.sMDT = Nothing
        oTab_PerfilConfig.oMDT_ = Nothing
    End Sub

End Class
