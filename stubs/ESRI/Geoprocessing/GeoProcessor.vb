' Stand-in for the host library's geoprocessor (ESRI.ArcGIS.Geoprocessing: GeoProcessor, IGeoProcessor(2),
' IGeoProcessorResult). It runs the one system tool the add-in calls by name, FeatureClassToFeatureClass
' (in_features, out_path, out_name[, where_clause]): the class's schema and rows are copied into a geodatabase
' (a feature dataset in out_path, such as "...\SDO.gdb/GEO", is only a name prefix), with its spatial reference.
' The project's own toolbox (not in this repository) has one tool the add-in runs by name, 6CreateIDParGrid2: a
' replacement worked out from its callers is below. Other tools fail with a message that GetMessages returns.
Imports System.IO
Imports Path = System.IO.Path
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.DataSourcesRaster
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports NetTopologySuite.Algorithm.Locate
Imports NG = NetTopologySuite.Geometries

Namespace ESRI.ArcGIS.Geoprocessing

    Public Interface IGeoProcessorResult
        ReadOnly Property ReturnValue As Object
        ReadOnly Property MessageCount As Integer
        Function GetMessages(severity As Integer) As String
    End Interface

    Public Interface IGeoProcessor
        Function Execute(Name As String, ValueArray As IVariantArray, TrackCancel As Object) As IGeoProcessorResult
        Function GetMessages(ByRef severity As Object) As String
        Sub AddToolbox(toolbox As String)
        Property OverwriteOutput As Boolean
    End Interface

    Public Interface IGeoProcessor2
        Inherits IGeoProcessor
    End Interface

    Public Class GeoProcessor
        Implements IGeoProcessor2

        Private ReadOnly m_messages As New List(Of String)
        Private ReadOnly m_toolboxes As New List(Of String)

        Public Property OverwriteOutput As Boolean Implements IGeoProcessor.OverwriteOutput

        ''' <summary>
        ''' Only records the toolbox path, which appears in the error text for an unknown tool.
        ''' ArcObjects loads the toolbox so its tools can be run; here only the tools named in
        ''' Execute run, whatever toolboxes are added.
        ''' </summary>
        Public Sub AddToolbox(toolbox As String) Implements IGeoProcessor.AddToolbox
            m_toolboxes.Add(toolbox)
        End Sub

        ''' <summary>The messages of the last Execute, one a line. Severity 0 (all) is what the add-in asks for.</summary>
        Public Function GetMessages(ByRef severity As Object) As String Implements IGeoProcessor.GetMessages
            ' The severity argument is ignored and every message of the last Execute is returned,
            ' while ArcObjects returns only the messages of the severity asked for.
            Return String.Join(vbCrLf, m_messages)
        End Function

        ''' <summary>
        ''' TrackCancel is ignored, so a run cannot be cancelled through it as it can in ArcObjects.
        ''' </summary>
        Public Function Execute(Name As String, ValueArray As IVariantArray, TrackCancel As Object) As IGeoProcessorResult Implements IGeoProcessor.Execute
            m_messages.Clear()
            Dim args As New List(Of String)
            For i As Integer = 0 To If(ValueArray Is Nothing, 0, ValueArray.Count) - 1
                Dim v As Object = ValueArray.Element(i)
                ' CStr turns each argument into text, so only string parameters such as paths work
                ' here. ArcObjects also takes objects such as an opened feature class, and for
                ' those CStr throws before the Executing message is recorded.
                args.Add(If(v Is Nothing, "", CStr(v)))
            Next
            m_messages.Add("Executing: " & Name & " " & String.Join(" ", args.Select(Function(a) """" & a & """")))
            m_messages.Add("Start Time: " & Date.Now.ToString("ddd MMM d HH:mm:ss yyyy", Globalization.CultureInfo.InvariantCulture))
            Dim tool As String = Name
            If tool.Contains("_") AndAlso tool.EndsWith("_conversion", StringComparison.OrdinalIgnoreCase) Then tool = tool.Substring(0, tool.LastIndexOf("_"c))
            Try
                Dim ret As Object
                Select Case tool.ToLowerInvariant()
                    Case "featureclasstofeatureclass"
                        ret = FeatureClassToFeatureClass(args)
                    Case "6createidpargrid2"
                        ret = CreateIDParGrid2(args)
                    Case Else
                        Throw New Runtime.InteropServices.COMException("ERROR 000816: The tool is not valid: " & Name &
                            " is not a system tool of this host stand-in" &
                            If(m_toolboxes.Count > 0, " (toolboxes added: " & String.Join(", ", m_toolboxes) & ")", ""), &H80004005)
                End Select
                m_messages.Add("Succeeded at " & Date.Now.ToString("ddd MMM d HH:mm:ss yyyy", Globalization.CultureInfo.InvariantCulture))
                Return New GeoProcessorResult(ret, m_messages)
            Catch ex As Exception
                m_messages.Add(ex.Message)
                m_messages.Add("Failed to execute (" & Name & ").")
                If TypeOf ex Is Runtime.InteropServices.COMException Then Throw
                Throw New Runtime.InteropServices.COMException(ex.Message, ex)
            End Try
        End Function

        ' in_features, out_path, out_name[, where_clause]
        Private Function FeatureClassToFeatureClass(args As List(Of String)) As Object
            If args.Count < 3 Then Throw New ArgumentException("FeatureClassToFeatureClass needs in_features, out_path and out_name.")
            Dim src As GdbTable = GdbWorkspace.OpenClassPath(args(0), False)
            Dim gdb As String = Nothing, dataset As String = Nothing
            If Not GdbPath.SplitDatasetPath(args(1), gdb, dataset) Then
                Throw New Runtime.InteropServices.COMException("ERROR 000732: Output Location: Dataset " & args(1) & " does not exist or is not supported", &H80004005)
            End If
            Dim outName As String = args(2)
            ' Arguments after the where clause are ignored here, so every source field is copied
            ' as it is. The ArcGIS tool reads them as the field mapping and configuration keyword.
            Dim where As String = If(args.Count > 3, args(3), "")
            Dim dst As GdbWorkspace = GdbWorkspace.OpenPath(gdb)
            Dim existing As String = dst.Store.ResolveTable(outName)
            If existing IsNot Nothing Then
                If Not OverwriteOutput Then
                    Throw New Runtime.InteropServices.COMException("ERROR 000258: Output " & args(1) & "\" & outName & " already exists", &H80004005)
                End If
                dst.Store.Execute("DROP TABLE " & JetSql.QuoteIdent(existing))
                dst.Store.ForgetFields(existing)
            End If

            ' The schema: the source's own CREATE TABLE text under the new name (keeps declared types and collations).
            Dim createSql As Object = src.Store.Scalar("SELECT sql FROM sqlite_master WHERE type = 'table' AND name = @p0", src.TableName)
            Dim ddl As String
            If createSql IsNot Nothing AndAlso Not TypeOf createSql Is DBNull Then
                ddl = Regex.Replace(CStr(createSql), "^\s*CREATE\s+TABLE\s+(""[^""]+""|\[[^\]]+\]|`[^`]+`|\S+?)\s*\(",
                                    "CREATE TABLE " & JetSql.QuoteIdent(outName).Replace("$", "$$") & " (", RegexOptions.IgnoreCase)
            Else
                ddl = "CREATE TABLE " & JetSql.QuoteIdent(outName) & " (" &
                      String.Join(", ", Enumerable.Range(0, src.FieldList.FieldCount).Select(
                          Function(i) JetSql.QuoteIdent(src.FieldList.Field(i).Name) & " " &
                                      If(src.FieldList.Field(i).Type = esriFieldType.esriFieldTypeOID, "INTEGER PRIMARY KEY",
                                         CType(src.FieldList.Field(i), Field).DeclaredType))) & ")"
            End If
            dst.Store.Execute(ddl)
            dst.Store.ForgetFields(outName)
            dst.Store.SetSpatialReferenceCode(outName, src.Store.SpatialReferenceCode(src.TableName))

            ' The rows, with new OBJECTIDs numbered from 1 in the source's order.
            Dim cols As New List(Of String)
            Dim raws As New List(Of String)
            For i As Integer = 0 To src.FieldList.FieldCount - 1
                If src.FieldList.Field(i).Type = esriFieldType.esriFieldTypeOID Then Continue For
                cols.Add(JetSql.QuoteIdent(src.FieldList.Field(i).Name))
                raws.Add(GdbStore.RawColumn(src.FieldList.Field(i).Name))
            Next
            Dim sel As String = "SELECT " & If(cols.Count = 0, "1", String.Join(", ", raws)) & " FROM " & JetSql.QuoteIdent(src.TableName)
            If Not String.IsNullOrWhiteSpace(where) Then sel &= " WHERE " & JetSql.TranslateExpression(where)
            If src.HasOID Then sel &= " ORDER BY OBJECTID"
            Dim ins As String = "INSERT INTO " & JetSql.QuoteIdent(outName) & " (" & String.Join(", ", cols) & ") VALUES (" &
                                String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(k) "@p" & k)) & ")"
            Dim rows As List(Of Object()) = src.Store.Query(sel)
            Dim own As Boolean = Not dst.Store.InTransaction
            If own Then dst.Store.Execute("BEGIN")
            Try
                For Each r As Object() In rows
                    If cols.Count = 0 Then
                        dst.Store.Execute("INSERT INTO " & JetSql.QuoteIdent(outName) & " DEFAULT VALUES")
                    Else
                        dst.Store.Execute(ins, r)
                    End If
                Next
                If own Then dst.Store.Execute("COMMIT")
            Catch
                If own Then dst.Store.Execute("ROLLBACK")
                Throw
            End Try
            m_messages.Add(rows.Count & " rows copied to " & outName & ".")
            Return dst.PathName.TrimEnd("/"c) & "/" & If(String.IsNullOrEmpty(dataset), "", dataset & "/") & outName
        End Function

        ' The project's tool 6CreateIDParGrid2 (plots, uncultivable areas, out_text, out_raster), as its callers read it
        ' (frmAjustaPMin.CreaConosPiezometricos, cGlobalsArcMap.CreaatePDispRasterV3): the plots rasterised by their
        ' NHID (a whole number) in 5 m cells on a 5 m grid, a cell taking the first plot (by OBJECTID) that holds its
        ' centre; cells whose centre lies in an uncultivable area are NoData. out_text is that grid as an ESRI ASCII
        ' grid; out_raster the raster dataset (an .asc grid here) with its attribute table Value, Count, NHID (kept
        ' beside it in "<grid>.vat", a SQLite file with the table VAT).
        Private Function CreateIDParGrid2(args As List(Of String)) As Object
            If args.Count < 4 Then Throw New ArgumentException("6CreateIDParGrid2 needs the plots, the uncultivable areas, the text grid and the raster.")
            Const cell As Double = 5
            Dim plots As GdbTable = GdbWorkspace.OpenClassPath(args(0), True)
            Dim iNhid As Integer = plots.FindField("NHID")
            If iNhid < 0 Then Throw New Runtime.InteropServices.COMException("ERROR 000728: Field NHID does not exist within table", &H80004005)
            Dim lPlots As New List(Of KeyValuePair(Of Integer, NG.Geometry))
            For Each r As GdbRow In plots.Select_(Nothing)
                Dim g As IGeometry = CType(r, GdbFeature).Shape
                If g Is Nothing OrElse g.IsEmpty Then Continue For
                If Not TypeOf r.Value(iNhid) Is Integer Then
                    m_messages.Add("Plot " & r.OID & " left out: its NHID (" & r.Value(iNhid).ToString() & ") is not a whole number.")
                    Continue For
                End If
                lPlots.Add(New KeyValuePair(Of Integer, NG.Geometry)(CInt(r.Value(iNhid)), NtsBridge.ToNts(g)))
            Next
            Dim env As New NG.Envelope()
            For Each kv In lPlots
                env.ExpandToInclude(kv.Value.EnvelopeInternal)
            Next
            Dim x0 As Double = 0, y0 As Double = 0, nc As Integer = 0, nr As Integer = 0
            If Not env.IsNull Then
                x0 = Math.Floor(env.MinX / cell) * cell
                y0 = Math.Floor(env.MinY / cell) * cell
                nc = CInt(Math.Ceiling((env.MaxX - x0) / cell))
                nr = CInt(Math.Ceiling((env.MaxY - y0) / cell))
            End If
            Dim grid As New AsciiGrid(nc, nr, x0, y0, cell)
            ' Marks the cells whose centre lies inside the geometry with the value (only NoData cells unless bAll).
            Dim Paint = Sub(geom As NG.Geometry, v As Double, bAll As Boolean)
                            Dim loc As New IndexedPointInAreaLocator(geom)
                            Dim e As NG.Envelope = geom.EnvelopeInternal
                            For c As Integer = Math.Max(0, CInt(Math.Floor((e.MinX - x0) / cell))) To Math.Min(nc - 1, CInt(Math.Floor((e.MaxX - x0) / cell)))
                                For rr As Integer = Math.Max(0, CInt(Math.Floor((grid.YTop - e.MaxY) / cell))) To Math.Min(nr - 1, CInt(Math.Floor((grid.YTop - e.MinY) / cell)))
                                    If Not bAll AndAlso Not grid.IsNoData(grid.Data(c, rr)) Then Continue For
                                    Dim pt As New NG.Coordinate(x0 + (c + 0.5) * cell, grid.YTop - (rr + 0.5) * cell)
                                    If loc.Locate(pt) = NG.Location.Interior Then grid.Data(c, rr) = v
                                Next
                            Next
                        End Sub
            For Each kv In lPlots
                Paint(kv.Value, kv.Key, False)
            Next
            For Each r As GdbRow In GdbWorkspace.OpenClassPath(args(1), True).Select_(Nothing)
                Dim g As IGeometry = CType(r, GdbFeature).Shape
                If g IsNot Nothing AndAlso Not g.IsEmpty Then Paint(NtsBridge.ToNts(g), grid.NoData, True)
            Next

            Dim sText As String = GdbPath.Resolve(args(2))
            Dim sRaster As String = GdbPath.Resolve(args(3))
            If Not Path.HasExtension(sRaster) Then sRaster &= ".asc"
            For Each f As String In {sText, sRaster}
                If File.Exists(f) AndAlso Not OverwriteOutput Then
                    Throw New Runtime.InteropServices.COMException("ERROR 000258: Output " & f & " already exists", &H80004005)
                End If
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(f)))
            Next
            grid.FilePath = sText
            grid.Save()
            grid.FilePath = sRaster
            grid.Save()
            ' The attribute table: one row per value, its cell count and the plot's NHID.
            Dim sVat As String = sRaster & ".vat"
            ' A new file (not the old one emptied): a connection still open on the old table keeps reading that.
            File.Delete(sVat)
            File.WriteAllBytes(sVat, New Byte() {})
            Dim vat As GdbStore = GdbStore.Open(sVat)
            vat.Execute("CREATE TABLE VAT (OBJECTID INTEGER PRIMARY KEY, Value INTEGER, Count INTEGER, NHID TEXT)")
            Dim counts As New SortedDictionary(Of Long, Long)
            For Each v As Double In grid.Data
                If grid.IsNoData(v) Then Continue For
                Dim n As Long = 0
                counts.TryGetValue(CLng(v), n)
                counts(CLng(v)) = n + 1
            Next
            For Each kv As KeyValuePair(Of Long, Long) In counts
                vat.Execute("INSERT INTO VAT (Value, Count, NHID) VALUES (@p0, @p1, @p2)", kv.Key, kv.Value, kv.Key.ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            m_messages.Add(nc & " x " & nr & " cells of " & cell & " m, " & counts.Count & " plots, written to " & sText & " and " & sRaster & ".")
            Return sRaster
        End Function
    End Class

    Public Class GeoProcessorClass
        Inherits GeoProcessor
    End Class

    Friend Class GeoProcessorResult
        Implements IGeoProcessorResult

        Private ReadOnly m_ret As Object
        Private ReadOnly m_messages As List(Of String)

        Friend Sub New(ret As Object, messages As List(Of String))
            m_ret = ret
            m_messages = New List(Of String)(messages)
        End Sub

        Public ReadOnly Property ReturnValue As Object Implements IGeoProcessorResult.ReturnValue
            Get
                Return m_ret
            End Get
        End Property

        Public ReadOnly Property MessageCount As Integer Implements IGeoProcessorResult.MessageCount
            Get
                Return m_messages.Count
            End Get
        End Property

        Public Function GetMessages(severity As Integer) As String Implements IGeoProcessorResult.GetMessages
            ' Severity is ignored here too: all messages copied at construction are returned, not
            ' only those of the severity asked for as in ArcObjects.
            Return String.Join(vbCrLf, m_messages)
        End Function
    End Class

End Namespace
