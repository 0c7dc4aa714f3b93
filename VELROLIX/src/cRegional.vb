Option Compare Text

Imports System.IO
Imports System.Text

''' <summary>
''' Texts of the user interface by key (g_oRegional). Keys are upper case: "VELROLIX.TOOL_RAMAL.CAPTION",
''' "SPMSG149", "FRMTAB_RAMALS.CMDGUARDAR". Callers keep their own default text when a key is missing.
''' </summary>
Public Class cRegional

    Public dControlTextDic As New Dictionary(Of String, String)
    Public sIdioma As String

    ''' <summary>
    ''' Loads sDatosPath\Regional\&lt;sIdioma&gt;.txt: one "KEY=Text" a line, "#" starts a comment,
    ''' "\n" in a text is a line break. A missing file leaves the dictionary empty.
    ''' </summary>
    Public Sub New(ByVal sDatosPath As String, ByVal sIdiomaUsuari As String)
        sIdioma = sIdiomaUsuari
        Dim sFile As String = Path.Combine(Path.Combine(sDatosPath, "Regional"), sIdioma & ".txt")
        If Not File.Exists(sFile) Then
            Trace.WriteLine("No existe el fichero de textos " & sFile, "cRegional")
            Exit Sub
        End If
        For Each sLinea As String In File.ReadAllLines(sFile, Encoding.UTF8)
            If sLinea.Trim = "" OrElse sLinea.TrimStart.StartsWith("#") Then Continue For
            Dim i As Integer = sLinea.IndexOf("="c)
            If i <= 0 Then Continue For
            Dim sClave As String = UCase(sLinea.Substring(0, i).Trim)
            dControlTextDic(sClave) = sLinea.Substring(i + 1).Trim.Replace("\n", vbCrLf)
        Next
    End Sub

    ''' <summary>
    ''' Text of the key with %1..%4 replaced by the arguments. A missing key returns the key
    ''' itself, so a message still says which text is missing.
    ''' </summary>
    Public Function GetRegionalText(ByVal sClave As String, Optional ByVal s1 As String = "", Optional ByVal s2 As String = "", Optional ByVal s3 As String = "", Optional ByVal s4 As String = "") As String
        Dim sText As String = Nothing
        If Not dControlTextDic.TryGetValue(UCase(sClave), sText) Then Return sClave
        Return sText.Replace("%1", s1).Replace("%2", s2).Replace("%3", s3).Replace("%4", s4)
    End Function

    ''' <summary>
    ''' Sets the form's caption (key "&lt;FORM&gt;") and the Text of every control found by
    ''' "&lt;FORM&gt;.&lt;CONTROL&gt;", inner controls included. sFormName replaces the form's Name when given.
    ''' </summary>
    Public Sub UpdateControlText(ByVal sFormName As String, ByVal oForm As System.Windows.Forms.Control)
        If sFormName = "" Then sFormName = oForm.Name
        Dim sText As String = Nothing
        If dControlTextDic.TryGetValue(UCase(sFormName), sText) Then oForm.Text = sText
        UpdateChildText(UCase(sFormName), oForm)
    End Sub

    Private Sub UpdateChildText(ByVal sPrefix As String, ByVal oParent As System.Windows.Forms.Control)
        For Each oCtl As System.Windows.Forms.Control In oParent.Controls
            Dim sText As String = Nothing
            If oCtl.Name <> "" AndAlso dControlTextDic.TryGetValue(sPrefix & "." & UCase(oCtl.Name), sText) Then oCtl.Text = sText
            If oCtl.HasChildren Then UpdateChildText(sPrefix, oCtl)
        Next
    End Sub

End Class
