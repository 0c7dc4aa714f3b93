' Shows per-node simulation results from the shared dictionary g_ENResultsDic (percent, then
' iteration, then node ID, each ending in a list of doubles) in a grid, a chart and an ArcGIS map
' selection, and exports aggregates to semicolon-separated files. Grid key and mouse events call
' DrawlelectedNodeProfile, which charts indices 7, 2 and 3 of each node's list for every iteration
' and selects the same nodes on the "Nodos" layer. Button2_Click and GetCurvaSistemaDic both keep
' nodes whose index 10 matches a chosen value and whose index 1 truncates to 3, then aggregate
' index 9. Each export builds its text in a StringBuilder, writes it with WriteLineInFile and
' opens the file with Process.Start.
Imports ESRI.ArcGIS

Partial Public Class frmENSimul
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Path of the file that Button2_Click recreates, fills with per-node averages and then opens.
    ''' </summary>
    Dim m_theOutputHCCKFile As String
    Friend WithEvents cbxPercents As System.Windows.Forms.ComboBox
    Friend WithEvents dGridFallos As System.Windows.Forms.DataGridView
    Friend WithEvents cbxEB As System.Windows.Forms.ComboBox
    Friend WithEvents MSChartPerfil As System.Windows.Forms.DataVisualization.Charting.Chart

    ''' <summary>
    ''' Escape clears the grid selection and refills both grids with the same arguments that
    ''' DrawlelectedNodeProfile uses for multi-row selections. Combo index 0 stands for "TOTAL",
    ''' meaning all percents; any other index uses the selected item's text.
    ''' </summary>
    Private Sub dGridFallos_KeyUp(sender As Object, e As KeyEventArgs)
        Try
            If e.KeyCode = Keys.Escape Then
                dGridFallos.ClearSelection()
                FillDataGrid1(0, 999999)
                Dim theName As String
                If (cbxPercents.SelectedIndex = 0) Then
                    theName = "TOTAL"
                Else
                    ' Str puts a leading space before positive numbers and Trim removes it, so 25
                    ' becomes "25", matching the dictionary keys.
                    theName = Trim(Str(cbxPercents.SelectedItem))
                End If
                FillDataGridFallos(theName, "")
            End If
        Catch ex As Exception
            ' Inside a Catch, Err.Description holds the caught exception's message, so any failure
            ' ends in a message box rather than propagating.
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the node ID from each selected row and adds one chart point per iteration to series 2,
    ''' 3 and 4. It also builds an OR-joined SQL filter from those IDs and selects the matching
    ''' features on the map.
    ''' </summary>
    Private Sub DrawlelectedNodeProfile()
        Try
            Dim theNodeID As String
            Dim thePercentFile As String
            Dim theIter As String
            Dim theSQL As String = ""
            Dim theNodeColl As Geodatabase.IFeatureCursor
            Dim theNodeFeat As Geodatabase.IFeature
            Dim theNodeLayer As ESRI.ArcGIS.Carto.IFeatureLayer
            Dim thePercent As String
            MSChartPerfil.Visible = True
            ' Only series 2 to 4 are cleared, so repeated clicks do not pile up points; other
            ' series keep their data.
            MSChartPerfil.Series(2).Points.Clear()
            MSChartPerfil.Series(3).Points.Clear()
            MSChartPerfil.Series(4).Points.Clear()
            MSChartPerfil.Series(2).ToolTip = "Data Point Y Value"

            ' With more than one row selected, the first grid is refilled before the profiles are
            ' drawn.
            If dGridFallos.SelectedRows.Count > 1 Then
                FillDataGrid1(0, 999999)
            End If

            For Each SelectedRow As DataGridViewRow In dGridFallos.SelectedRows
                ' The first cell must hold exactly the node ID used as the innermost dictionary
                ' key, or the lookups below throw.
                theNodeID = Trim(SelectedRow.Cells(0).Value)

                If (cbxPercents.SelectedIndex = 0) Then
                    thePercent = "TOTAL"
                Else
                    thePercent = Trim(Str(cbxPercents.SelectedItem))
                End If

                Dim theresultcollecExtra As New Dictionary(Of String, Object)
                Dim theresultcollec As New Dictionary(Of String, Object)
                Dim theResultsList As New List(Of Double)
                Dim i As Integer
                If thePercent = "TOTAL" Then
                    'Carga los resultados para todas las iteraciones y para todos los porciento
                    For i = 1 To Me.cbxPercents.Items.Count - 1
                        ' The loop starts at item 1 because item 0 is the "TOTAL" entry itself,
                        ' not a percent key.
                        thePercentFile = Trim(Me.cbxPercents.Items.Item(i).ToString)
                        ' If the percent key is absent, TryGetValue sets the variable to Nothing,
                        ' so reading its Keys throws and control goes to the Catch.
                        g_ENResultsDic.TryGetValue(thePercentFile, theresultcollecExtra)
                        For Each Iter As String In theresultcollecExtra.Keys
                            theresultcollecExtra.TryGetValue(Iter, theresultcollec)
                            ' Indexing by node ID throws KeyNotFoundException when this iteration
                            ' lacks the node, which stops the whole drawing at the Catch.
                            theResultsList = theresultcollec(theNodeID)
                            'Insert values to GD series
                            MSChartPerfil.ChartAreas.Item(0).Visible = True
                            'TimeSeries
                            MSChartPerfil.Series.Item(2).Points.AddXY(thePercentFile + "%/i" + Iter + "-n" + theNodeID, Math.Round(theResultsList(7), 1))
                            MSChartPerfil.Series.Item(3).Points.AddXY(thePercentFile + "%/i" + Iter + "-n" + theNodeID, Math.Round(theResultsList(2)))
                            MSChartPerfil.Series.Item(4).Points.AddXY(thePercentFile + "%/i" + Iter + "-n" + theNodeID, Math.Round(theResultsList(3)))
                        Next
                    Next
                Else
                    'Carga los resultados para todas las iteraciones 
                    thePercentFile = thePercent
                    ' Same lookup as the TOTAL branch, but only for the one selected percent.
                    g_ENResultsDic.TryGetValue(thePercent, theresultcollecExtra)
                    For Each Iter As String In theresultcollecExtra.Keys
                        theresultcollecExtra.TryGetValue(Iter, theresultcollec)
                        theResultsList = theresultcollec(theNodeID)
                        'Insert values to GD series
                        MSChartPerfil.ChartAreas.Item(0).Visible = True
                        'TimeSeries
                        MSChartPerfil.Series.Item(2).Points.AddXY(thePercentFile + "%/i" + Iter + "-n" + theNodeID, Math.Round(theResultsList(7), 1))
                        MSChartPerfil.Series.Item(3).Points.AddXY(thePercentFile + "%/i" + Iter + "-n" + theNodeID, Math.Round(theResultsList(2)))
                        MSChartPerfil.Series.Item(4).Points.AddXY(thePercentFile + "%/i" + Iter + "-n" + theNodeID, Math.Round(theResultsList(3)))
                    Next

                End If
                ' Each node adds "Nodos.IDNode='X' OR ". The trailing four characters " OR " are
                ' cut after the loop, so nodes A and B yield "Nodos.IDNode='A' OR
                ' Nodos.IDNode='B'".
                theSQL = theSQL & "Nodos.IDNode='" & theNodeID & "' OR "
                'Marca Nodos EB del escenario
                If dGridFallos.SelectedRows.Count = 1 Then
                    ' The flag passed to MarcaEscenario is True only when exactly one row is
                    ' selected.
                    MarcaEscenario(theNodeID, True)
                Else
                    MarcaEscenario(theNodeID, False)
                End If
            Next
            theSQL = Mid(theSQL, 1, Len(theSQL) - 4)
            theNodeLayer = GetFLayer(g_pMxDoc, "Nodos", g_Simul, "")
            ' The selection result is esriSelectionResultNew, so it replaces whatever was selected
            ' on the "Nodos" layer.
            SelectFeatureByAtribute(g_pMxDoc, theNodeLayer, theSQL, ESRI.ArcGIS.Carto.esriSelectionResultEnum.esriSelectionResultNew, True)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub dGridFallos_MouseUp(sender As Object, e As MouseEventArgs)
        ' Mouse-up fires after the grid has updated its selection, so the profile reflects the
        ' rows just clicked.
        DrawlelectedNodeProfile()
    End Sub

    ''' <summary>
    ''' For each percent, averages Qmed (index 9) per node across all iterations, counting only
    ''' nodes of the chosen EB whose index 1 truncates to 3. Each node's list holds sum, count,
    ''' running mean and the percent's value from g_ENResultsDic3, and the results are written as a
    ''' CSV file.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        Dim Iter As Object
        Dim theResultcollecExtra As New Dictionary(Of String, Object)
        Dim theresultcollec As New Dictionary(Of String, Object)
        Dim theNodeID As Object
        Dim theResultsList As List(Of Double)
        Dim thePercentFile As String
        Dim theresultcollecExtra2 As Dictionary(Of String, List(Of Double))
        Dim theEBnode As String
        Dim theList As List(Of Double)
        Dim theDatosKeyValue As KeyValuePair(Of String, List(Of Double))

        ' Converted with Trim(Str()) like index 10 below, so both sides compare as the same text,
        ' e.g. 5 becomes "5".
        theEBnode = Trim(Str(cbxEB.SelectedItem))

        Dim theQHDicExtra As New Dictionary(Of String, Object)
        theQHDicExtra = New Dictionary(Of String, Object)
        Dim theQHDic3 As Double
        Dim HmaxNode As Object, maxH As Double, minH As Double
        Dim AccumH As Double, NumberH As Long
        Dim ResultsList As New List(Of Double)
        Dim Qmed As Double
        Dim intVol As Double
        Dim theKey As String
        Dim Hmax As Double
        Dim theQHDic As Dictionary(Of String, List(Of Double))

        For Each thePercentFile In g_ENResultsDic.Keys
            g_ENResultsDic.TryGetValue(thePercentFile, theResultcollecExtra)
            theresultcollecExtra2 = New Dictionary(Of String, List(Of Double))
            ' A missing percent leaves theQHDic3 at 0, since TryGetValue writes the default
            ' Double.
            g_ENResultsDic3.TryGetValue(thePercentFile, theQHDic3)
            For Each iterNumber As String In theResultcollecExtra.Keys
                theResultcollecExtra.TryGetValue(iterNumber, theresultcollec)
                maxH = -9999
                minH = 9999
                AccumH = 0
                NumberH = 0
                For Each theNodeID In theresultcollec.Keys
                    theresultcollec.TryGetValue(theNodeID, ResultsList)
                    intVol = ResultsList(1)
                    Qmed = ResultsList(9)
                    If (theEBnode = Trim(Str(ResultsList(10)))) Then
                        ' Int rounds toward negative infinity, so 3.9 passes and 2.99 does not.
                        ' Rows whose Qmed equals -9999 exactly are left out of the average.
                        If Int(intVol) = 3 And (Qmed <> -9999) Then
                            If theresultcollecExtra2.ContainsKey(theNodeID) = False Then
                                theList = New List(Of Double)
                                theList.Add(Qmed)
                                theList.Add(1)
                                theList.Add(Qmed)
                                theList.Add(theQHDic3)
                                theresultcollecExtra2.Add(theNodeID, theList)
                            Else
                                theresultcollecExtra2.TryGetValue(theNodeID, theList)
                                theList(0) += Qmed
                                theList(1) += 1
                                ' The mean is recomputed on every addition: Qmed 10 and then 14
                                ' give [24, 2, 12, ...].
                                theList(2) = theList(0) / theList(1)
                                theList(3) = theQHDic3
                            End If
                        End If
                    End If
                Next
            Next

            'En el caso que quieran generar los resultados de la curva por porciento
            theQHDicExtra.Add(thePercentFile, theresultcollecExtra2)


        Next

        ' Creating and immediately closing the stream leaves an empty file, which WriteLineInFile
        ' then fills.
        Dim theOUTPUT As System.IO.FileStream = System.IO.File.Create(m_theOutputHCCKFile)
        Dim sb As New System.Text.StringBuilder
        theOUTPUT.Close()
        ' The header has four names, while each data row ends with an extra semicolon. The HMedMax
        ' column receives the running mean and QMed receives the g_ENResultsDic3 value.
        sb.AppendLine("PERCENT" & ";" & "IDNode" & ";" & "HMedMax" & ";" & "QMed")

        For Each thePercentFile In theQHDicExtra.Keys
            For Each theDatosKeyValue In theQHDicExtra.Item(thePercentFile)
                theNodeID = theDatosKeyValue.Key
                Hmax = theDatosKeyValue.Value(2)
                theQHDic3 = theDatosKeyValue.Value(3)
                ' Numbers are concatenated with the current culture, so some locales write a
                ' decimal comma inside the semicolon-separated fields.
                sb.AppendLine(thePercentFile & ";" & theNodeID & ";" & Math.Round(Hmax, 1) & ";" & Math.Round(theQHDic3, 1) & ";")
            Next
        Next
        WriteLineInFile(m_theOutputHCCKFile, sb.ToString) ' Salva el buffer en el fichero.
        ' Opens the file with whatever application the system associates with its extension.
        Process.Start(m_theOutputHCCKFile)
    End Sub

    ''' <summary>
    ''' Returns a dictionary from percent to another dictionary from iteration to [Qmax, minimum
    ''' Qmed, mean Qmed, maximum Qmed, node ID of that maximum, theEBnode]. An empty thePercent or
    ''' theIter means every percent or every iteration.
    ''' </summary>
    Private Function GetCurvaSistemaDic(ByVal theEBnode As String, Optional ByVal thePercent As String = "", Optional ByVal theIter As String = "") As Dictionary(Of String, Object)
        Dim theNodeID As Object
        Dim theResultsDic As Dictionary(Of String, Object)
        Dim theresultcollec As New Dictionary(Of String, Object)
        Dim theResultsList As New Dictionary(Of String, Object)
        Dim EBnodeValue As String
        Dim thePercentFile As String
        Dim theresultcollecExtra2 As Dictionary(Of String, List(Of Double))
        Dim theIFINList As New List(Of Double)
        Dim theQHDic3 As Double
        Dim Qmed As Double
        Dim intVol As Double
        Dim Hmax As Double
        Dim QmaxNode As Double
        Dim Iter As String
        Dim maxH As Double, minH As Double, AccumH As Double, Qmax As Double, NumberH As Long
        Dim HmaxNode As Object

        Dim theResultsDicE As New Dictionary(Of String, Object)
        theResultsDicE = New Dictionary(Of String, Object)
        For Each percent As String In g_ENResultsDic.Keys
            ' An empty thePercent matches every key, so all percents are summarized.
            If (percent = thePercent Or thePercent = "") Then
                g_ENResultsDic.TryGetValue(percent, theresultcollec)
                theresultcollecExtra2 = New Dictionary(Of String, List(Of Double))
                For Each iterInCurva As String In theresultcollec.Keys
                    If iterInCurva = theIter Or theIter = "" Then
                        theresultcollec.TryGetValue(iterInCurva, theResultsList)
                        maxH = -9999
                        minH = 9999
                        AccumH = 0
                        Qmax = 0
                        NumberH = 0
                        HmaxNode = Nothing
                        For Each theNodeID In theResultsList.Keys
                            theResultsList.TryGetValue(theNodeID, theIFINList)
                            intVol = theIFINList(1)
                            Hmax = theIFINList(4)
                            Qmed = theIFINList(9)
                            QmaxNode = theIFINList(5)
                            EBnodeValue = Trim(Str(theIFINList(10)))
                            If (EBnodeValue = theEBnode) Then
                                ' Qmax considers every node of the EB regardless of index 1.
                                ' Because it starts at 0, negative index 5 values never raise it.
                                If QmaxNode > Qmax Then
                                    Qmax = QmaxNode
                                End If
                                ' This test truncates Qmed before comparing, so -9998.5 also
                                ' counts as -9999 and is excluded, unlike the exact comparison in
                                ' Button2_Click.
                                If Int(intVol) = 3 And (Int(Qmed) <> -9999) Then
                                    NumberH = NumberH + 1
                                    If Qmed > maxH Then
                                        maxH = Qmed
                                        HmaxNode = theNodeID
                                    End If
                                    If Qmed < minH Then
                                        minH = Qmed
                                    End If
                                    AccumH = AccumH + Qmed
                                End If
                            End If

                        Next
                        ' When no node qualifies, NumberH is 0 and the division gives NaN, while
                        ' minH and maxH keep their starting values of 9999 and -9999.
                        AccumH = AccumH / NumberH

                        Dim theListExtra As New List(Of Double)
                        theListExtra.Add(Qmax)
                        theListExtra.Add(minH)
                        theListExtra.Add(AccumH)
                        theListExtra.Add(maxH)
                        ' The node ID and EB value are converted to Double when added to this
                        ' list, so they must be numeric text. A Nothing HmaxNode converts to 0.
                        theListExtra.Add(HmaxNode)
                        theListExtra.Add(theEBnode)

                        theresultcollecExtra2.Add(iterInCurva, theListExtra)
                    End If
                Next
                ' Iteration keys come from a dictionary, so they are unique and the Add above
                ' cannot collide.
                theResultsDicE.Add(percent, theresultcollecExtra2)
            End If
        Next
        Return theResultsDicE
    End Function

    ''' <summary>
    ''' Writes a six-column semicolon file from theResultsMat and opens it, showing a progress
    ''' window while it runs.
    ''' </summary>
    Private Sub SaveENResultsQH(ByVal theOutPutFile As String, ByVal NIter As Integer)
        Dim row As String
        Dim rw As Integer
        Dim theResultsMat(,) As Object

        Try
            Dim d1Str As String, d2Str As String, d3Str As String, d4Str As String, dimStr As String, d2Strt As String
            Dim theOUTPUT As System.IO.FileStream = System.IO.File.Create(theOutPutFile)
            Dim sb As New System.Text.StringBuilder
            theOUTPUT.Close()
            sb.AppendLine("Qiter" & ";" & "HIter" & ";" & "QPercentMed" & ";" & "HMedMax" & ";" & "QiterMaxH" & ";" & "HIterMaxH")

            ' An existing progress form is reused. A new one is made owned by the application
            ' window through GWL_HWNDPARENT so it stays above it.
            If theProgressForm Is Nothing Then
                theProgressForm = New SplashProgress()
                theProgressForm.Show()
                SetWindowLong(theProgressForm.Handle.ToInt32, GWL_HWNDPARENT, g_App.hWnd)
            End If

            ' Rows and columns start at 1, so row 0 and column 0 of the matrix are not written.
            For rw = 1 To UBound(theResultsMat, 1)
                If (theResultsMat(rw, 1)) Is Nothing Then
                    d1Str = Nothing
                Else
                    ' The rounded value is stored as text through implicit conversion, and a
                    ' Nothing cell becomes an empty field, so 12.34 followed by Nothing gives
                    ' "12.3;;".
                    d1Str = Math.Round(theResultsMat(rw, 1), 1)
                End If
                If (theResultsMat(rw, 2)) Is Nothing Then
                    d2Str = Nothing
                Else
                    d2Str = Math.Round(theResultsMat(rw, 2), 1)
                End If
                If (theResultsMat(rw, 3)) Is Nothing Then
                    d2Strt = Nothing
                Else
                    d2Strt = Math.Round(theResultsMat(rw, 3), 1)
                End If
                If (theResultsMat(rw, 4)) Is Nothing Then
                    d3Str = Nothing
                Else
                    d3Str = Math.Round(theResultsMat(rw, 4), 1)
                End If
                If (theResultsMat(rw, 5)) Is Nothing Then
                    d4Str = Nothing
                Else
                    d4Str = Math.Round(theResultsMat(rw, 5), 1)
                End If
                If (theResultsMat(rw, 6)) Is Nothing Then
                    dimStr = Nothing
                Else
                    dimStr = Math.Round(theResultsMat(rw, 6), 1)
                End If
                sb.AppendLine(d1Str & ";" & d2Str & ";" & d2Strt & ";" & d3Str & ";" & d4Str & ";" & dimStr & ";")
            Next
            WriteLineInFile(theOutPutFile, sb.ToString) ' Salva el buffer en el fichero.
            Process.Start(theOutPutFile)
            ' The progress form closes here on success and in the Catch on failure.
            theProgressForm.Close()

        Catch ex As Exception
            MsgBox(Err.Description)

            If theProgressForm IsNot Nothing Then theProgressForm.Close()
        End Try
    End Sub

End Class
