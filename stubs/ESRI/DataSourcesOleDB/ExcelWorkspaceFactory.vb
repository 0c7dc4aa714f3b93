' Stand-in for the host library's Excel workspace factory (ESRI.ArcGIS.DataSourcesOleDB, created by the add-in from
' its ProgID "esriDataSourcesOleDB.ExcelWorkspaceFactory"): a workbook opens as a workspace whose tables are its
' sheets ("Hoja1" or "Hoja1$"). The workbook must be an Office Open XML file (the zip form that .xlsx uses,
' whatever its extension); the old binary .xls form is not read. Each sheet's first row names the columns; a column
' whose cells are all numbers becomes a Double field, any other a String field; an OBJECTID column numbers the rows.
' The sheets are loaded into an in-memory SQLite database and served by the geodatabase stand-in's tables.
Imports System.Globalization
Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Xml.Linq
Imports ESRI.ArcGIS.Geodatabase

Namespace ESRI.ArcGIS.DataSourcesOleDB

    <ProgId("esriDataSourcesOleDB.ExcelWorkspaceFactory")>
    Public Class ExcelWorkspaceFactory
        Implements IWorkspaceFactory2

        Private Shared ReadOnly S As XNamespace = "http://schemas.openxmlformats.org/spreadsheetml/2006/main"
        Private Shared ReadOnly R As XNamespace = "http://schemas.openxmlformats.org/officeDocument/2006/relationships"
        Private Shared ReadOnly PR As XNamespace = "http://schemas.openxmlformats.org/package/2006/relationships"

        Public Function IsWorkspace(fileName As String) As Boolean Implements IWorkspaceFactory.IsWorkspace
            Dim p As String = GdbPath.Resolve(fileName)
            If Not File.Exists(p) Then Return False
            Dim head(1) As Byte
            Using fs As New FileStream(p, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                If fs.Read(head, 0, 2) < 2 Then Return False
            End Using
            Return head(0) = AscW("P"c) AndAlso head(1) = AscW("K"c)
        End Function

        ''' <summary>
        ''' hWnd is ignored here, unlike ArcObjects, where it is the parent window for any dialog
        ''' shown while opening the workbook.
        ''' </summary>
        Public Function OpenFromFile(fileName As String, hWnd As Integer) As IWorkspace Implements IWorkspaceFactory.OpenFromFile
            Dim p As String = GdbPath.Resolve(fileName)
            If Not File.Exists(p) Then Throw New COMException("Workbook not found: " & fileName, &H80040228)
            If Not IsWorkspace(p) Then Throw New COMException("Only Office Open XML workbooks are read: " & fileName, &H80040228)
            Dim store As GdbStore = GdbStore.OpenMemory()
            Using zip As ZipArchive = ZipFile.OpenRead(p)
                Dim sharedStrings As List(Of String) = ReadSharedStrings(zip)
                Dim wb As XDocument = Load(zip, "xl/workbook.xml")
                Dim rels As XDocument = Load(zip, "xl/_rels/workbook.xml.rels")
                For Each sh As XElement In wb.Descendants(S + "sheet")
                    Dim name As String = CStr(sh.Attribute("name"))
                    Dim rid As String = CStr(sh.Attribute(R + "id"))
                    Dim target As String = rels.Descendants(PR + "Relationship").
                        Where(Function(x) CStr(x.Attribute("Id")) = rid).Select(Function(x) CStr(x.Attribute("Target"))).FirstOrDefault()
                    If target Is Nothing Then Continue For
                    Dim entry As String = If(target.StartsWith("/"), target.TrimStart("/"c), "xl/" & target)
                    LoadSheet(store, name, ReadCells(Load(zip, entry), sharedStrings))
                Next
            End Using
            Return New GdbWorkspace(store, p, esriWorkspaceType.esriLocalDatabaseWorkspace)
        End Function

        Private Shared Function Load(zip As ZipArchive, entryName As String) As XDocument
            Dim e As ZipArchiveEntry = zip.GetEntry(entryName)
            If e Is Nothing Then Return New XDocument()
            Using st As Stream = e.Open()
                Return XDocument.Load(st)
            End Using
        End Function

        Private Shared Function ReadSharedStrings(zip As ZipArchive) As List(Of String)
            Dim res As New List(Of String)
            For Each si As XElement In Load(zip, "xl/sharedStrings.xml").Descendants(S + "si")
                res.Add(String.Concat(si.Descendants(S + "t").Select(Function(t) t.Value)))
            Next
            Return res
        End Function

        ' The cells of a sheet as rows of text (Nothing for an empty cell), by column index.
        Private Shared Function ReadCells(sheet As XDocument, sharedStrings As List(Of String)) As List(Of Dictionary(Of Integer, String))
            Dim rows As New List(Of Dictionary(Of Integer, String))
            For Each row As XElement In sheet.Descendants(S + "row")
                Dim cells As New Dictionary(Of Integer, String)
                Dim nextCol As Integer = 0
                For Each c As XElement In row.Elements(S + "c")
                    Dim col As Integer = nextCol
                    Dim ref As String = CStr(c.Attribute("r"))
                    If ref IsNot Nothing Then col = ColumnIndex(ref)
                    nextCol = col + 1
                    Dim t As String = CStr(c.Attribute("t"))
                    Dim v As XElement = c.Element(S + "v")
                    Dim text As String = Nothing
                    If t = "s" AndAlso v IsNot Nothing Then
                        text = sharedStrings(Integer.Parse(v.Value, CultureInfo.InvariantCulture))
                    ElseIf t = "inlineStr" Then
                        text = String.Concat(c.Descendants(S + "t").Select(Function(x) x.Value))
                    ElseIf v IsNot Nothing Then
                        text = v.Value
                    End If
                    If text IsNot Nothing Then cells(col) = text
                Next
                rows.Add(cells)
            Next
            Return rows
        End Function

        Private Shared Function ColumnIndex(cellRef As String) As Integer
            Dim n As Integer = 0
            For Each ch As Char In cellRef
                If Not Char.IsLetter(ch) Then Exit For
                n = n * 26 + (AscW(Char.ToUpperInvariant(ch)) - AscW("A"c) + 1)
            Next
            Return n - 1
        End Function

        Private Shared Sub LoadSheet(store As GdbStore, name As String, rows As List(Of Dictionary(Of Integer, String)))
            If rows.Count = 0 Then Return
            Dim header As Dictionary(Of Integer, String) = rows(0)
            Dim cols As List(Of Integer) = header.Keys.OrderBy(Function(k) k).ToList()
            Dim numeric As New Dictionary(Of Integer, Boolean)
            For Each c As Integer In cols
                Dim allNum As Boolean = True
                For i As Integer = 1 To rows.Count - 1
                    Dim v As String = Nothing
                    If rows(i).TryGetValue(c, v) AndAlso v <> "" AndAlso
                       Not Double.TryParse(v, NumberStyles.Float, CultureInfo.InvariantCulture, Nothing) Then
                        allNum = False
                        Exit For
                    End If
                Next
                numeric(c) = allNum
            Next
            Dim defs As New List(Of String) From {"OBJECTID INTEGER PRIMARY KEY"}
            For Each c As Integer In cols
                defs.Add(JetSql.QuoteIdent(header(c)) & If(numeric(c), " DOUBLE", " TEXT(255) COLLATE NOCASE"))
            Next
            store.Execute("CREATE TABLE " & JetSql.QuoteIdent(name) & " (" & String.Join(", ", defs) & ")")
            Dim ins As String = "INSERT INTO " & JetSql.QuoteIdent(name) & " (" & String.Join(", ", cols.Select(Function(c) JetSql.QuoteIdent(header(c)))) &
                                ") VALUES (" & String.Join(", ", Enumerable.Range(0, cols.Count).Select(Function(k) "@p" & k)) & ")"
            For i As Integer = 1 To rows.Count - 1
                If rows(i).Count = 0 Then Continue For
                Dim args(cols.Count - 1) As Object
                For k As Integer = 0 To cols.Count - 1
                    Dim v As String = Nothing
                    If Not rows(i).TryGetValue(cols(k), v) OrElse v = "" Then
                        args(k) = DBNull.Value
                    ElseIf numeric(cols(k)) Then
                        args(k) = Double.Parse(v, NumberStyles.Float, CultureInfo.InvariantCulture)
                    Else
                        args(k) = v
                    End If
                Next
                store.Execute(ins, args)
            Next
        End Sub
    End Class

    Public Class ExcelWorkspaceFactoryClass
        Inherits ExcelWorkspaceFactory
    End Class

End Namespace
