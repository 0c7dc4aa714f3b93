' Runs network calculations over ArcGIS data: a static overpressure per node written into the
' NOD_SP field, earth-movement sample points laid along each branch, and trench output built by a
' geoprocessing tool. Each routine takes its connection string, paths, workspace and feature
' classes from the shared g_oGlobals and g_oGlobalsArcGis objects. Where node or branch data is
' needed it builds cProjecte models, and it writes results back through ArcObjects cursors. Option
' Compare Text makes the plain string comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor

Partial Public Class frmPanelControl
	Inherits System.Windows.Forms.Form

    Private Sub Button12_Click_4(sender As System.Object, e As System.EventArgs)
        Dim strFuncio As String
        strFuncio = InputBox("Seleccionar tipo de función de dissipación de onda: " & vbCrLf & "1 - Usar funcion parábolica " & vbCrLf & "2 - Usar funcion cúbica ", "SIGOPRAM", "2")
        ' A cancelled dialog returns an empty string, which fails both tests and ends the handler
        ' before any work is done.
        If strFuncio <> "1" And strFuncio <> "2" Then Exit Sub

        Dim strParams As String
        ' Under Option Strict Off the string is converted to a number for these tests. The chosen
        ' type only fills the default coefficients offered in the next dialog, and the user may
        ' overwrite them.
        If strFuncio = 1 Then strParams = "0;2;-2;1" Else If strFuncio = 2 Then strParams = "-0.4;1.4;-1.1;1"

        strParams = InputBox("Introduzca parametros A,B,C,D de la función disipacion ordenados y separados por ';' Ax^3+BX^2+CX+D", "SIGOPRAM", strParams)

        Dim strPercent As String

        ' The answer is passed as a string straight to CalcularSobrePresionEstatica, so only the
        ' values 1, 2 and 3 are let through.
        strPercent = InputBox("Considerar derivaciones a hidrantes?" & vbCrLf & "1=Sí, 2=No, 3=Media Geométrica", "SIGOPRAM", "3")
        If strPercent <> "1" And strPercent <> "2" And strPercent <> "3" Then Exit Sub

        Dim HlPrFCursor As IFeatureCursor = Nothing
        For Each itm As String In ListBox1.SelectedItems
            ' Each selected network gets its own project model, and that model then supplies the
            ' NOD_SP value for every node feature of the network.
            Dim oproj As New cProjecte(g_oGlobals.sConnString, itm, g_oGlobals, 2, True, False, False, True, False, Nothing, False, False)
            oproj.CalcularSobrePresionEstatica(itm, strPercent, strParams)
            ' Quotes in the network name are doubled so the name stays inside the SQL literal. The
            ' column is cleared for the whole network before the per-feature write below.
            g_oGlobalsArcGis.oWorkspace.ExecuteSQL("Update Nodos Set NOD_SP=0 Where Nodos.Red='" & Replace(itm, "'", "''") & "'")
            Dim HLF As IQueryFilter = New QueryFilter
            HLF.WhereClause = "Red='" & Replace(itm, "'", "''") & "'"
            ' This is a non-recycling update cursor, so each fetched feature is its own object and
            ' Store writes the change back at once.
            HlPrFCursor = g_oGlobalsArcGis.oNodFClass.Update(HLF, False)
            Dim HLF1 As IFeature = HlPrFCursor.NextFeature
            While Not (HLF1 Is Nothing)
                Dim ID As String = HLF1.Value(HLF1.Fields.FindField("IdNode"))
                Dim oNod As cNodos = oproj.GetNodo2(ID)
                HLF1.Value(HLF1.Fields.FindField("NOD_SP")) = oNod.NOD_SP
                HLF1.Store()
                HLF1 = HlPrFCursor.NextFeature
            End While

        Next
        ' Each loop pass replaces the cursor, so this release acts on the cursor of the last
        ' network processed.
        If Not HlPrFCursor Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(HlPrFCursor) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(HlPrFCursor)

        MsgBox("Cálculo de sobre presiones [NOD_SP] terminado!", MsgBoxStyle.Information, "SIGOPRAM")
    End Sub

    Private Sub Button3_Click_8(sender As System.Object, e As System.EventArgs)
        Dim frm As New frmParqueSolar
        frm.Show()
    End Sub

    Private Sub Button5_Click_3(sender As System.Object, e As System.EventArgs)
    End Sub

    ''' <summary>
    ''' Places one point per dPK-long stretch of every branch into MovTerras_SDO. Each point sits at
    ''' the middle of its stretch and records the stretch start (pki) and end (pkf). The model is
    ''' reclassified first so that arc branch ids and node PKs are current.
    ''' </summary>
    Private Sub SDO_MovimientoTerras(ByVal theSDOMdb As String, ByVal aRed As String, ByVal dPK As Double, ByRef oproj As cProjecte)
        Dim oFClass As IFeatureClass = Nothing
        Dim oBuff As IFeatureBuffer
        Dim oInsert As IFeatureCursor = Nothing
        Try
            Dim dicRamals As Dictionary(Of String, cTab_Ramals) = Nothing
            oproj.Get_ListaTab_Ramals(aRed, dicRamals)
            ' Every arc's branch id is set to -1 before the two classification calls rebuild the
            ' assignments, so no id from an earlier run survives.
            oproj.lArcos.ForEach(Sub(w As cArcos) w.iRamalId = -1)
            oproj.CalsificaRamalsFromFlagNodes(aRed)
            oproj.ClasificaNodosConRamalPks()
            g_oGlobalsArcGis.GetArcosVerticesSegments(oproj, Nothing, "", "", False)
            oFClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(theSDOMdb, "MovTerras_SDO", True)
            oBuff = oFClass.CreateFeatureBuffer
            ' A buffered insert cursor is used, so features may stay in memory until the Flush
            ' after the loops.
            oInsert = oFClass.Insert(True)
            For Each oramal As cTab_Ramals In oproj.lTab_Ramals
                Dim aRamal As Integer = oramal.IDRamal
                Dim lNodesRamal = oproj.lNodes.FindAll(Function(w As cNodos) w.idRamal = aRamal And (w.TIPUS = "NOD" Or w.TIPUS = "RED"))
                If lNodesRamal.Count > 0 Then
                    ' The branch length is taken as the largest PK among its NOD and RED nodes.
                    Dim dPKFinal As Double = lNodesRamal.Max(Function(x As cNodos) As Double
                                                                 Return x.pK
                                                             End Function)

                    ' Example with dPK=20 and dPKFinal=45.3, so Int gives 45. The loop passes i=0,
                    ' 20 and 40, giving centres 10 and 30, then 50, which is clamped to 45. At
                    ' that last centre 45+10>45, so it is the final stretch: pki=35 and pkf=45.3.
                    For i As Integer = 0 To Int(dPKFinal) Step dPK
                        Dim dPK_Act As Double = i + dPK / 2
                        If dPK_Act > Int(dPKFinal) Then dPK_Act = Int(dPKFinal)
                        Dim bUltimTram As Boolean
                        If (dPK_Act + dPK / 2) > Int(dPKFinal) Then bUltimTram = True Else bUltimTram = False
                        ' The arc chosen is the first R-type arc of this branch whose first and
                        ' last vertex PKs enclose the centre PK.
                        Dim oArcRamal As cArcos = oproj.lArcos.FindAll(Function(w As cArcos) w.iRamalId = aRamal And w.TIPUS = "R").Find(Function(w As cArcos) w.lVertices(0).pkIn <= dPK_Act And w.lVertices(w.lVertices.Count - 1).pkIn >= dPK_Act)
                        If Not oArcRamal Is Nothing Then
                            Dim oVert As cArcosVertices = oproj.GetPointFromRamalPK(oArcRamal.lVertices, dPK_Act)
                            Dim pt As IPoint = New ESRI.ArcGIS.Geometry.Point
                            pt.PutCoords(oVert.X, oVert.Y)
                            oBuff.Shape = pt
                            oBuff.Value(oBuff.Fields.FindField("idramal")) = aRamal
                            oBuff.Value(oBuff.Fields.FindField("ramal")) = oramal.NomRamal
                            oBuff.Value(oBuff.Fields.FindField("pk")) = dPK_Act
                            oBuff.Value(oBuff.Fields.FindField("pki")) = dPK_Act - dPK / 2
                            If bUltimTram = True Then
                                oBuff.Value(oBuff.Fields.FindField("pkf")) = dPKFinal
                            Else
                                oBuff.Value(oBuff.Fields.FindField("pkf")) = dPK_Act + dPK / 2
                            End If
                            oInsert.InsertFeature(oBuff)
                        Else
                            ' A branch stretch with no covering arc only raises a message, and the
                            ' loop goes on with the next stretch.
                            MsgBox("Error al crear punto MovTerras en ramal:" & oramal.NomRamal & "(" & oramal.IDRamal & ") en pk:" & dPK_Act)
                        End If
                    Next
                End If
            Next
            ' Flush writes any buffered inserts still held in memory to the feature class.
            oInsert.Flush()
            If Not oFClass Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFClass) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFClass)
            If Not oInsert Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oInsert) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oInsert)
        Catch ex As Exception
            MsgBox(ex.Message & vbCrLf & ex.StackTrace)
            ' The error path flushes too, so points inserted before the failure are still written.
            If Not oInsert Is Nothing Then oInsert.Flush()
            If Not oFClass Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oFClass) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oFClass)
            If Not oInsert Is Nothing AndAlso System.Runtime.InteropServices.Marshal.IsComObject(oInsert) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oInsert)
        End Try
    End Sub


    ''' <summary>
    ''' Refreshes the Arcos_T table of each given network and then runs the 5ASGCALCULAZANJAS
    ''' geoprocessing tool over the T-type arcs of those networks. Afterwards it strips Zanjas_Int
    ''' down to a fixed set of fields. The progress bar has lReds.Count + 2 steps: one per network,
    ''' one after the arguments are built and one after the tool runs.
    ''' </summary>
    Private Sub CalculaZanja_(ByVal lReds As List(Of String))
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            g_oGlobalsArcGis.oStatusBar.ShowProgressBar("Calculando Zanjas", 0, lReds.Count + 2, 1, True)
            g_oGlobalsArcGis.oStatusBar.ProgressBar.Position = 0
            g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(True)
            Dim strWHERE As String
            For Each itm As String In lReds
                g_oGlobalsArcGis.oStatusBar.StepProgressBar()
                strWHERE = strWHERE & "RED='" & Replace(itm, "'", "''") & "' OR "
                g_oGlobalsArcGis.ActualizaTabla_Arcos_T(itm)
            Next
            ' The last four characters, the trailing " OR ", are cut off. Example: networks A and
            ' B give " And (RED='A' OR RED='B')". An empty list makes the length -4, so Mid raises
            ' and the handler below reports the error.
            strWHERE = " And (" & Mid(strWHERE, 1, Len(strWHERE) - 4) & ")"
            Dim oArgs As IVariantArray = New VarArray
            ' Tool arguments are built only for a local geodatabase, from paths under
            ' sSimulPath\sSimulName\GEO.mdb. Any other workspace type only shows a message.
            If g_oGlobalsArcGis.oWorkspace.Type = esriWorkspaceType.esriLocalDatabaseWorkspace Then
                oArgs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\GEO.mdb\GEO\Arcos")
                oArgs.Add("[TIPUS] = 'T'" & strWHERE)
                oArgs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\GEO.mdb\GEO\Parcelas")
                oArgs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\GEO.mdb\Arcos_T")
                oArgs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\GEO.mdb\GEO\Zanjas")
                oArgs.Add(g_oGlobals.sSimulPath & "\" & g_oGlobals.sSimulName & "\GEO.mdb\GEO\Zanjas_Int")
            Else
                MsgBox("No Implementado en SDE")
            End If
            g_oGlobalsArcGis.oStatusBar.StepProgressBar()

            Dim gpResult As ESRI.ArcGIS.Geoprocessing.IGeoProcessorResult
            gpResult = g_GP.Execute("5ASGCALCULAZANJAS", oArgs, Nothing)
            g_oGlobalsArcGis.oStatusBar.StepProgressBar()
            'Get rid of surplus fields

            Dim lFinalFields = New List(Of String)
            With lFinalFields
                .Add("OBJECTID")
                .Add("SHAPE")
                .Add("RED")
                .Add("AGRUPACIO")
                .Add("COUNT_IDARC")
                .Add("IDFINCA")
                .Add("ID_PAR")
                .Add("TIPUS")
                .Add("SHAPE_LENGTH")
            End With
            Dim oFinalFClass As IFeatureClass = g_oGlobalsArcGis.GetFClassFromGeoDataBase(g_oGlobals.sGeoPath, "Zanjas_Int", True)
            Dim nDeleted As Integer = 0
            ' The loop bound is read once, while every deletion shifts the later fields down by
            ' one, so i - nDeleted points at the next field not yet checked. Example: with
            ' OBJECTID, X and SHAPE, X is deleted at i=1, and i=2 then reads index 1, which is
            ' SHAPE.
            For i As Integer = 0 To oFinalFClass.Fields.FieldCount - 1
                Dim oFld As IField = oFinalFClass.Fields.FIeld(i - nDeleted)
                ' List.Contains compares case-sensitively whatever Option Compare says, so the
                ' field name is upper-cased to match the list entries.
                If lFinalFields.Contains(UCase(oFld.Name)) = False Then
                    oFinalFClass.DeleteField(oFld)
                    nDeleted = nDeleted + 1
                End If
            Next
            g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
            g_oGlobalsArcGis.oStatusBar.HideProgressBar()
            g_oGlobalsArcGis.oStatusBar.Message(0) = "Calculando Zanjas (Proceso finalizado correctamente)"
            System.Windows.Forms.Cursor.Current = Cursors.Default
            MsgBox("Proceso Concluido.", vbInformation, "SIGOPRAM")
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = Cursors.Default
            g_oGlobalsArcGis.oStatusBar.PlayProgressAnimation(False)
            g_oGlobalsArcGis.oStatusBar.Message(0) = "Calculando Zanjas (ERRROR!)"
            g_oGlobalsArcGis.oStatusBar.HideProgressBar()
            MsgBox(Err.Description, vbCritical, "SIGOPRAM")
            ' Message 0 from the geoprocessor is shown after the error text to show tool output
            ' when the failure came from the tool.
            MsgBox(g_GP.GetMessages(0))
        End Try
    End Sub

End Class
