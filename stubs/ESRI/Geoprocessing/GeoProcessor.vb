' Stand-in for the host library's geoprocessor (ESRI.ArcGIS.Geoprocessing: GeoProcessor, IGeoProcessor(2),
' IGeoProcessorResult). It runs the one system tool the add-in calls by name, FeatureClassToFeatureClass
' (in_features, out_path, out_name[, where_clause]): the class's schema and rows are copied into a geodatabase
' (a feature dataset in out_path, such as "...\SDO.gdb/GEO", is only a name prefix). Other tools, such as the project's
' own toolbox tools, are not part of the host and fail with a message that GetMessages returns.
Imports System.Text.RegularExpressions
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Geodatabase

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

        Public Sub AddToolbox(toolbox As String) Implements IGeoProcessor.AddToolbox
            m_toolboxes.Add(toolbox)
        End Sub

        ''' <summary>The messages of the last Execute, one a line. Severity 0 (all) is what the add-in asks for.</summary>
        Public Function GetMessages(ByRef severity As Object) As String Implements IGeoProcessor.GetMessages
            Return String.Join(vbCrLf, m_messages)
        End Function

        Public Function Execute(Name As String, ValueArray As IVariantArray, TrackCancel As Object) As IGeoProcessorResult Implements IGeoProcessor.Execute
            m_messages.Clear()
            Dim args As New List(Of String)
            For i As Integer = 0 To If(ValueArray Is Nothing, 0, ValueArray.Count) - 1
                Dim v As Object = ValueArray.Element(i)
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
            Return String.Join(vbCrLf, m_messages)
        End Function
    End Class

End Namespace
