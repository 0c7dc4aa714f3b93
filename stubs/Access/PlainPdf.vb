' Stand-in for Access automation (Microsoft.Office.Interop.Access): the PDF writer behind DoCmd.OutputTo. It writes a
' minimal PDF (A4 landscape, Helvetica) with the report name, a header line of column names and one line per row, in
' columns, over as many pages as needed.
Imports System.IO
Imports System.Text

Namespace Microsoft.Office.Interop.Access

    Friend Module PlainPdf

        Private Const PageW As Double = 842, PageH As Double = 595, Margin As Double = 36
        Private Const MaxCellChars As Integer = 40
        ' Average Helvetica glyph width, as a fraction of the font size, used to lay the columns out.
        Private Const CharW As Double = 0.55

        ''' <summary>
        ''' Unlike Access, which lays a report out from its design (sections, controls, grouping,
        ''' formatting), this lists every column of the record source as plain text. The report name
        ''' is the title, column widths come from the longest value, and each page has a footer with
        ''' the row count and the page number.
        ''' </summary>
        Friend Sub Write(file As String, title As String, columns As List(Of String), rows As List(Of String()))
            ' Column widths in characters, and a font size that makes them fit across the page.
            Dim widths(columns.Count - 1) As Integer
            Dim total As Integer = 0
            For j As Integer = 0 To columns.Count - 1
                Dim w As Integer = columns(j).Length
                For Each r In rows
                    w = Math.Max(w, r(j).Length)
                Next
                widths(j) = Math.Min(w, MaxCellChars) + 2
                total += widths(j)
            Next
            Dim fs As Double = Math.Max(5, Math.Min(9, (PageW - 2 * Margin) / (Math.Max(total, 1) * CharW)))
            Dim lh As Double = fs * 1.35
            Dim top As Double = PageH - Margin - 14 - 10
            Dim perPage As Integer = Math.Max(1, CInt(Math.Floor((top - lh - Margin) / lh)))
            Dim pageCount As Integer = Math.Max(1, CInt(Math.Ceiling(rows.Count / perPage)))

            Dim pages As New List(Of String)
            For p As Integer = 0 To pageCount - 1
                Dim sb As New StringBuilder()
                Text(sb, "F2", 14, Margin, PageH - Margin - 14, title)
                Dim footer As String = rows.Count & " rows - page " & (p + 1) & " / " & pageCount
                Text(sb, "F1", 8, PageW - Margin - footer.Length * 8 * CharW, Margin / 2, footer)
                Dim y As Double = top
                Dim x As Double = Margin
                For j As Integer = 0 To columns.Count - 1
                    Text(sb, "F2", fs, x, y, Cut(columns(j)))
                    x += widths(j) * fs * CharW
                Next
                sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "0.5 w {0:0.##} {1:0.##} m {2:0.##} {1:0.##} l S" & vbLf,
                                Margin, y - lh * 0.3, PageW - Margin)
                If rows.Count = 0 Then Text(sb, "F1", fs, Margin, y - lh, "(no rows)")
                For i As Integer = p * perPage To Math.Min(rows.Count, (p + 1) * perPage) - 1
                    y -= lh
                    x = Margin
                    For j As Integer = 0 To columns.Count - 1
                        If rows(i)(j) <> "" Then Text(sb, "F1", fs, x, y, Cut(rows(i)(j)))
                        x += widths(j) * fs * CharW
                    Next
                Next
                pages.Add(sb.ToString())
            Next

            ' Objects: 1 catalog, 2 page tree, 3 and 4 fonts, then a page and its content stream for each page.
            Dim objects As New List(Of String)
            Dim kids As New StringBuilder()
            For p As Integer = 0 To pageCount - 1
                kids.Append(5 + 2 * p).Append(" 0 R ")
            Next
            objects.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objects.Add("<< /Type /Pages /Kids [" & kids.ToString() & "] /Count " & pageCount & " >>")
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            objects.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica-Bold /Encoding /WinAnsiEncoding >>")
            For p As Integer = 0 To pageCount - 1
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " & PageW & " " & PageH & "] " &
                            "/Resources << /Font << /F1 3 0 R /F2 4 0 R >> >> /Contents " & (6 + 2 * p) & " 0 R >>")
                objects.Add("<< /Length " & Bytes(pages(p)).Length & " >>" & vbLf & "stream" & vbLf & pages(p) & "endstream")
            Next

            Using ms As New MemoryStream()
                Dim put = Sub(s As String)
                              Dim b As Byte() = Bytes(s)
                              ms.Write(b, 0, b.Length)
                          End Sub
                put("%PDF-1.4" & vbLf)
                Dim offsets As New List(Of Long)
                For k As Integer = 0 To objects.Count - 1
                    offsets.Add(ms.Position)
                    put((k + 1) & " 0 obj" & vbLf & objects(k) & vbLf & "endobj" & vbLf)
                Next
                Dim xref As Long = ms.Position
                put("xref" & vbLf & "0 " & (objects.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o In offsets
                    put(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                put("trailer" & vbLf & "<< /Size " & (objects.Count + 1) & " /Root 1 0 R >>" & vbLf &
                    "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                System.IO.File.WriteAllBytes(file, ms.ToArray())
            End Using
        End Sub

        ''' <summary>
        ''' Any value longer than 40 characters is cut to its first 39 characters plus "~", whatever
        ''' the report's design allows; a 45-character value shows only 39 of them.
        ''' </summary>
        Private Function Cut(s As String) As String
            Return If(s.Length > MaxCellChars, s.Substring(0, MaxCellChars - 1) & "~", s)
        End Function

        Private Sub Text(sb As StringBuilder, font As String, size As Double, x As Double, y As Double, s As String)
            sb.AppendFormat(Globalization.CultureInfo.InvariantCulture, "BT /{0} {1:0.##} Tf {2:0.##} {3:0.##} Td (", font, size, x, y)
            For Each c As Char In s
                If c = "\"c OrElse c = "("c OrElse c = ")"c Then sb.Append("\"c)
                sb.Append(c)
            Next
            sb.Append(") Tj ET").Append(vbLf)
        End Sub

        ''' <summary>The text in WinAnsi bytes (Latin-1 plus the euro sign); other characters become '?'.</summary>
        Private Function Bytes(s As String) As Byte()
            Dim b(s.Length - 1) As Byte
            For i As Integer = 0 To s.Length - 1
                Dim c As Integer = AscW(s(i))
                If c = &H20AC Then
                    b(i) = &H80
                ElseIf c < 256 AndAlso (c >= 32 OrElse c = 10 OrElse c = 13) Then
                    b(i) = CByte(c)
                Else
                    b(i) = AscW("?"c)
                End If
            Next
            Return b
        End Function

    End Module

End Namespace
