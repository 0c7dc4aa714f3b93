' Reads every row of the Tab_Tematicos, Tab_Tematicos_Lyrs and Tab_Tematicos_RemoveLayer tables
' and joins them into a list of cTab_Tematicos objects, each carrying its lyr layer rows and its
' TOC layer removal rows. An instance built with a path owns one SQLBuilder and one SQLManager.
' Each private loader first sets the builder's select on its table and then asks the manager for a
' DataSet, so the build must come before the fetch every time. GetTematicos runs the three loaders
' and matches child rows to parents by ID. Option Compare Text makes the string comparisons below,
' including the DBNull type checks, case-insensitive.
Option Compare Text
Imports System.Windows.Forms
Public Class cTab_Tematicos
    Implements IDisposable
    Public Property ID As Long
    Public Property Orden As Integer
    Public Property IDRegional As String
    Public Property Nombre As String
    Public Property NombreRegional As String
    ''' <summary>
    ''' Shows NombreRegional, which the loader copies from Nombre, so it stays Nothing when Nombre
    ''' is null in the table.
    ''' </summary>
    Overrides Function [ToString]() As String
        Return NombreRegional
    End Function
    ''' <summary>
    ''' Set by GetTematicos to the layer rows whose ID_Tematico equals ID, already in iOrden order;
    ''' an empty list, not Nothing, when no row matches.
    ''' </summary>
    Public Property lTematicoLyrs() As List(Of Tab_Tematicos_Lyrs)
    Public Class Tab_Tematicos_Lyrs
        Public ID_Tematico As Long
        Public slyrFile As String
        Public slyrFolder As String
        ''' <summary>
        ''' False when LyrUseFolderRed is null or zero, True for any other number.
        ''' </summary>
        Public blyrUseFolderRed As Boolean
        Public sTOCName As String
        Public bfiltraRed As Boolean
        ''' <summary>
        ''' Stays 0 when Orden is null, so such rows sort ahead of numbered ones.
        ''' </summary>
        Public iOrden As Integer
        Overrides Function ToString() As String
            Return slyrFile
        End Function
    End Class
    Public Property lTocRemoveLayers As List(Of Tab_tematicos_RemoveTOCLayer)
    Public Class Tab_tematicos_RemoveTOCLayer
        Public ID_Tematico As Long
        Public RemoveTOCLayer As String
        Public RemoveTOCLayeRegional As String
        Public RemoveTOCLayerNameWithRed As Boolean
        Overrides Function ToString() As String
            If Me.RemoveTOCLayerNameWithRed = True Then
                Return RemoveTOCLayer
            Else
                Return RemoveTOCLayer
            End If
        End Function
    End Class
    ''' <summary>
    ''' Shared by all three loaders: each load rewrites the builder's select before fetching, so
    ''' loads on one instance must run one at a time.
    ''' </summary>
    Dim bSQL As SQLBuilder
    Dim vsql As SQLManager

    ''' <summary>
    ''' Leaves bSQL and vsql as Nothing; the loaders use it for the per-row objects, and only
    ''' path-built instances can run the queries.
    ''' </summary>
    Sub New()
    End Sub
    Sub New(ByVal pRutaObres As String)
        Dim psRutaObres = pRutaObres
        bSQL = New SQLBuilder(1)
        ' A failing SQLManager is reported, not rethrown, leaving vsql Nothing; every later load
        ' then fails inside its Try, shows a message and returns an empty list.
        Try
            vsql = New SQLManager(psRutaObres)
        Catch ex As Exception
            MessageBox.Show("Error creating object cTematicos: " & ex.Message & ex.StackTrace, "SIGOPRAM ")
        End Try
    End Sub
    ''' <summary>
    ''' Runs the three table loads in turn and then links children to each parent by ID, so one call
    ''' reads each table exactly once.
    ''' </summary>
    Public Function GetTematicos(ByVal theSimulPath As String) As List(Of cTab_Tematicos)
        Dim lTematicos As List(Of cTab_Tematicos) = GetListOfTematicos()
        Dim lTemLyrs As List(Of Tab_Tematicos_Lyrs) = GetListOfTematicos_Lyrs(theSimulPath)
        Dim lTemRemoveLayers As List(Of Tab_tematicos_RemoveTOCLayer) = GetListOfTematicos_RemoveLayers()
        For Each item In lTematicos
            ' FindAll keeps source order, so each parent's layers stay sorted by iOrden; child
            ' rows whose ID_Tematico matches no parent are left out of the result.
            Dim tmpTmaticoLyrs = lTemLyrs.FindAll(Function(w) w.ID_Tematico = item.ID)
            Dim tmpRemoveLayrs = lTemRemoveLayers.FindAll(Function(w) w.ID_Tematico = item.ID)
            item.lTematicoLyrs = tmpTmaticoLyrs
            item.lTocRemoveLayers = tmpRemoveLayrs
        Next
        Return lTematicos
    End Function
    Private Function GetListOfTematicos() As List(Of cTab_Tematicos)
        Dim lTematicos As New List(Of cTab_Tematicos)
        Dim oTematico As cTab_Tematicos
        Dim sSQL As String
        Dim fields As String
        fields = "*"
        Dim tableRows As System.Data.DataSet
        Dim vTables As New ArrayList
        Dim _whereClause As String = String.Empty
        lTematicos.Clear()
        sSQL = " Tab_Tematicos "
        ' An empty where clause with fields "*" selects every column of every row.
        bSQL.buildSelectSQL(fields, sSQL, _whereClause, vTables)
        Dim iRecords As Integer = 0
        Try
            tableRows = vsql.getDataSet(bSQL, " Tab_Tematicos ")
            If tableRows.Tables(0).Rows.Count > 0 Then
                For i As Int16 = 0 To tableRows.Tables(0).Rows.Count - 1
                    oTematico = New cTab_Tematicos
                    oTematico.ID = tableRows.Tables(0).Rows(i)("ID")
                    ' A null Orden falls back to ID, so ID 7 with no Orden sorts as 7; OrderBy is
                    ' stable, so equal values keep the table's row order.
                    If Not tableRows.Tables(0).Rows(i)("Orden").GetType.ToString = "System.DBNull" Then
                        oTematico.Orden = tableRows.Tables(0).Rows(i)("Orden")
                    Else
                        oTematico.Orden = oTematico.ID
                    End If

                    If Not tableRows.Tables(0).Rows(i)("Nombre").GetType.ToString = "System.DBNull" Then
                        oTematico.Nombre = tableRows.Tables(0).Rows(i)("Nombre")
                        oTematico.NombreRegional = oTematico.Nombre
                    End If
                    If Not tableRows.Tables(0).Rows(i)("IDRegional").GetType.ToString = "System.DBNull" Then
                        oTematico.IDRegional = tableRows.Tables(0).Rows(i)("IDRegional")
                    End If
                    lTematicos.Add(oTematico)
                Next
            Else
                oTematico = Nothing
            End If
            tableRows.Dispose()
        Catch ex As Exception
            MessageBox.Show("Could not recover lTab_Tematicos: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try
        ' Also reached after an exception, returning the rows added before the failure, sorted.
        Return lTematicos.OrderBy(Function(f) f.Orden).ToList
    End Function
    Private Function GetListOfTematicos_Lyrs(ByVal sSimulPath As String) As List(Of Tab_Tematicos_Lyrs)
        Dim lTematicoLyr As New List(Of Tab_Tematicos_Lyrs)
        Dim oTematicoLyr As Tab_Tematicos_Lyrs
        Dim sSQL As String
        Dim fields As String
        fields = "*"
        Dim tableRows As System.Data.DataSet
        Dim vTables As New ArrayList
        Dim _whereClause As String = String.Empty
        lTematicoLyr.Clear()
        sSQL = " Tab_Tematicos_Lyrs "
        bSQL.buildSelectSQL(fields, sSQL, _whereClause, vTables)
        Try
            tableRows = vsql.getDataSet(bSQL, " Tab_Tematicos_Lyrs ")
            If tableRows.Tables(0).Rows.Count > 0 Then
                For i As Int16 = 0 To tableRows.Tables(0).Rows.Count - 1
                    oTematicoLyr = New Tab_Tematicos_Lyrs
                    oTematicoLyr.ID_Tematico = tableRows.Tables(0).Rows(i)("ID_Tematico")
                    If Not tableRows.Tables(0).Rows(i)("LyrFile").GetType.ToString = "System.DBNull" Then
                        oTematicoLyr.slyrFile = tableRows.Tables(0).Rows(i)("LyrFile")
                        ' Appends the extension only when ".LYR" appears nowhere in the name:
                        ' "Red" becomes "Red.lyr", while "Red.lyr" and "Red.LYR" stay as they are.
                        If InStr(UCase(oTematicoLyr.slyrFile), ".LYR") = 0 Then
                            oTematicoLyr.slyrFile = oTematicoLyr.slyrFile & ".lyr"
                        End If
                    End If
                    If Not tableRows.Tables(0).Rows(i)("LyrFolder").GetType.ToString = "System.DBNull" Then
                        Dim sFolder As String = tableRows.Tables(0).Rows(i)("LyrFolder")
                        ' Folder names are relative to the simulation path: path "Sim" and folder
                        ' "Capas" give "Sim\Capas".
                        oTematicoLyr.slyrFolder = sSimulPath + "\" + sFolder
                    Else
                        ' Without a folder the layer comes from the global lyr path instead of the
                        ' simulation path.
                        oTematicoLyr.slyrFolder = g_oGlobals.sLyrsPath
                    End If
                    If Not tableRows.Tables(0).Rows(i)("TOC_Nombre").GetType.ToString = "System.DBNull" Then
                        oTematicoLyr.sTOCName = tableRows.Tables(0).Rows(i)("TOC_Nombre")
                    End If
                    If Not tableRows.Tables(0).Rows(i)("Orden").GetType.ToString = "System.DBNull" Then
                        oTematicoLyr.iOrden = tableRows.Tables(0).Rows(i)("Orden")
                    End If
                    If Not tableRows.Tables(0).Rows(i)("LyrUseFolderRed").GetType.ToString = "System.DBNull" Then
                        Dim bUseFolder As String = tableRows.Tables(0).Rows(i)("LyrUseFolderRed")
                        ' The column text goes through CDbl, so "0" gives False and "1" or "-1"
                        ' give True; non-numeric text throws, and the Catch ends the load with the
                        ' rows read so far.
                        If CDbl(bUseFolder) = 0 Then
                            oTematicoLyr.blyrUseFolderRed = False
                        Else
                            oTematicoLyr.blyrUseFolderRed = True
                        End If
                    End If
                    If Not tableRows.Tables(0).Rows(i)("FiltraRed").GetType.ToString = "System.DBNull" Then
                        Dim bFiltraRed As String = tableRows.Tables(0).Rows(i)("FiltraRed")
                        If CDbl(bFiltraRed) = 0 Then
                            oTematicoLyr.bfiltraRed = False
                        Else
                            oTematicoLyr.bfiltraRed = True
                        End If
                    End If
                    lTematicoLyr.Add(oTematicoLyr)
                Next
            Else
                oTematicoLyr = Nothing
            End If
            tableRows.Dispose()
        Catch ex As Exception
            MessageBox.Show("Could not recover lTab_Tematicos: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try
        ' Sorted by iOrden, so GetTematicos hands each parent its layers in this order.
        Return lTematicoLyr.OrderBy(Function(f) f.iOrden).ToList
    End Function
    Private Function GetListOfTematicos_RemoveLayers() As List(Of Tab_tematicos_RemoveTOCLayer)
        Dim lTematicoRemoveLayers As New List(Of Tab_tematicos_RemoveTOCLayer)
        Dim oTematicoRemoveLayer As Tab_tematicos_RemoveTOCLayer
        Dim sSQL As String
        Dim fields As String
        fields = "*"
        Dim tableRows As System.Data.DataSet
        Dim vTables As New ArrayList
        Dim _whereClause As String = String.Empty
        lTematicoRemoveLayers.Clear()
        sSQL = " Tab_Tematicos_RemoveLayer "
        bSQL.buildSelectSQL(fields, sSQL, _whereClause, vTables)
        Try
            tableRows = vsql.getDataSet(bSQL, " Tab_Tematicos_RemoveLayer ")
            If tableRows.Tables(0).Rows.Count > 0 Then
                For i As Int16 = 0 To tableRows.Tables(0).Rows.Count - 1
                    oTematicoRemoveLayer = New Tab_tematicos_RemoveTOCLayer
                    oTematicoRemoveLayer.ID_Tematico = tableRows.Tables(0).Rows(i)("ID_Tematico")
                    If Not tableRows.Tables(0).Rows(i)("RemoveTOCLayer").GetType.ToString = "System.DBNull" Then
                        oTematicoRemoveLayer.RemoveTOCLayer = tableRows.Tables(0).Rows(i)("RemoveTOCLayer")
                    End If
                    ' Concatena_red fills RemoveTOCLayerNameWithRed with the same zero-or-not rule
                    ' as the layer flags; a null value leaves it False.
                    If Not tableRows.Tables(0).Rows(i)("Concatena_red").GetType.ToString = "System.DBNull" Then
                        Dim bConcatena_Red As String = tableRows.Tables(0).Rows(i)("Concatena_red")
                        If CDbl(bConcatena_Red) = 0 Then
                            oTematicoRemoveLayer.RemoveTOCLayerNameWithRed = False
                        Else
                            oTematicoRemoveLayer.RemoveTOCLayerNameWithRed = True
                        End If
                    End If
                    lTematicoRemoveLayers.Add(oTematicoRemoveLayer)
                Next
            Else
                oTematicoRemoveLayer = Nothing
            End If
            tableRows.Dispose()
        Catch ex As Exception
            MessageBox.Show("Could not recover lTab_Tematicos: " & ex.Message & ex.StackTrace, "SIGOPRAM")
        End Try
        ' Returned in table order, with no sort, unlike the other two loaders.
        Return lTematicoRemoveLayers
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Releases nothing itself; the flag only records that disposal has run.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The pattern's Dispose runs first and only marks the object disposed; the manager's
        ' connection is handled after it.
        Me.Dispose(True)
        GC.SuppressFinalize(Me)
        ' This closes the connection opened by the path constructor, when there is one, on every call to Dispose.
        If vsql IsNot Nothing Then vsql.closeConnection()
    End Sub
#End Region
End Class
