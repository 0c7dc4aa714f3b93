Option Compare Text

Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' General functions: the selected network of a combo, the network's Meta values, PK labels, inch
''' sizes and the keys allowed in numeric boxes.
''' </summary>
Module ModF

    ''' <summary>Units that an inch size (PolegadasToValue) is converted to.</summary>
    Public Enum TipoConversion
        ToMM = 0
        ToInches = 1
    End Enum

    ''' <summary>
    ''' The text of the item selected in a combo (the network of the toolbar selector), or Nothing
    ''' when no item is selected. With bAvisa the user is told to choose one first.
    ''' </summary>
    Public Function getSelectedTextFromCombo(ByVal oCombo As System.Windows.Forms.ComboBox, Optional ByVal bAvisa As Boolean = False) As String
        If oCombo Is Nothing OrElse oCombo.SelectedIndex < 0 OrElse oCombo.SelectedItem Is Nothing Then
            If bAvisa Then MsgBox("Seleccione una red en la lista de redes de la barra de herramientas.", MsgBoxStyle.Information, "SIGOPRAM")
            Return Nothing
        End If
        Dim sText As String = Trim(oCombo.SelectedItem.ToString)
        If sText = "" Then
            If bAvisa Then MsgBox("Seleccione una red en la lista de redes de la barra de herramientas.", MsgBoxStyle.Information, "SIGOPRAM")
            Return Nothing
        End If
        Return sText
    End Function

    ''' <summary>
    ''' The value of field sCampo of the network's row in the project's Meta table (nomRed = sRed).
    ''' A missing network, field or value gives 0 when bNumerico, and "" otherwise.
    ''' </summary>
    Public Function GetMetaRedInfo(ByVal sCampo As String, ByVal sRed As String, ByVal bNumerico As Boolean) As Object
        Dim vDefault As Object = IIf(bNumerico, CObj(0), CObj(""))
        If g_oGlobalsArcGis Is Nothing Then Return vDefault
        If g_oGlobalsArcGis.oWorkspace Is Nothing Then g_oGlobalsArcGis.GetProjectFClasses(False)
        If g_oGlobalsArcGis.oWorkspace Is Nothing Then Return vDefault
        Dim oTable As ITable
        Try
            oTable = CType(g_oGlobalsArcGis.oWorkspace, IFeatureWorkspace).OpenTable("Meta")
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "GetMetaRedInfo")
            Return vDefault
        End Try
        Dim iField As Integer = oTable.FindField(sCampo)
        If iField < 0 Then Return vDefault
        Dim oQF As IQueryFilter = New QueryFilter
        oQF.WhereClause = "nomRed='" & Replace(sRed, "'", "''") & "'"
        Dim oRow As IRow = oTable.Search(oQF, False).NextRow
        If oRow Is Nothing Then Return vDefault
        Dim v As Object = oRow.Value(iField)
        If v Is Nothing OrElse IsDBNull(v) Then Return vDefault
        If bNumerico AndAlso Not IsNumeric(v) Then Return vDefault
        Return v
    End Function

    ''' <summary>
    ''' A PK (chainage, metres) as a kilometre+metre label with the metres in three digits, rounded to
    ''' the metre: 45 gives "0+045", 2345.4 gives "2+345", -12 gives "-0+012".
    ''' </summary>
    Public Function FormatToPK(ByVal dPK As Double) As String
        Dim iPk As Long = CLng(Math.Round(Math.Abs(dPK), MidpointRounding.AwayFromZero))
        Dim sSigne As String = IIf(dPK < 0 And iPk > 0, "-", "")
        Return sSigne & CStr(iPk \ 1000) & "+" & Right("000" & CStr(iPk Mod 1000), 3)
    End Function

    ''' <summary>
    ''' A size in inches ("2", "2""", "2 1/2""", "3/4''", "1.5") converted: ToMM gives the nominal
    ''' diameter in millimetres (2" is DN50, 3" is DN80), ToInches the inches rounded to an integer.
    ''' A text that is not an inch size gives 0.
    ''' </summary>
    Public Function PolegadasToValue(ByVal sPolegadas As String, ByVal eTipo As TipoConversion) As Integer
        Dim dInches As Double = ParsePolegadas(sPolegadas)
        If dInches <= 0 Then Return 0
        If eTipo = TipoConversion.ToInches Then Return CInt(Math.Round(dInches))
        ' Nominal sizes of pipes and valves; any other size is the exact conversion.
        Dim dNominal(,) As Double = {{0.5, 15}, {0.75, 20}, {1, 25}, {1.25, 32}, {1.5, 40}, {2, 50}, {2.5, 65}, {3, 80},
                                     {4, 100}, {5, 125}, {6, 150}, {8, 200}, {10, 250}, {12, 300}, {14, 350}, {16, 400}}
        For i As Integer = 0 To dNominal.GetUpperBound(0)
            If Math.Abs(dNominal(i, 0) - dInches) < 0.001 Then Return CInt(dNominal(i, 1))
        Next
        Return CInt(Math.Round(dInches * 25.4))
    End Function

    ''' <summary>
    ''' True when a key typed in a numeric box must be discarded: digits and control keys pass;
    ''' with bDecimal also the decimal point, the comma and the minus sign.
    ''' </summary>
    Public Function TrapKey(ByVal iKey As Integer, ByVal bDecimal As Boolean) As Boolean
        If iKey < 32 Then Return False
        If iKey >= 48 And iKey <= 57 Then Return False
        If bDecimal And (iKey = 44 Or iKey = 46 Or iKey = 45) Then Return False
        Return True
    End Function

    ''' <summary>Shift bit of the Shift argument of the tools' mouse events.</summary>
    Public Const vbShiftMask As Integer = 1

    ''' <summary>
    ''' True when the current project (simulation) can be worked on: its geodatabase exists and its
    ''' network classes open. Otherwise, with bAvisa, the user is told which project is missing.
    ''' </summary>
    Public Function CheckCurrentSimul(ByVal bAvisa As Boolean) As Boolean
        If g_oGlobals Is Nothing OrElse g_oGlobalsArcGis Is Nothing Then Return False
        If g_oGlobalsArcGis.GetProjectFClasses(False) Then Return True
        If bAvisa Then MsgBox("No se encuentra el proyecto " & g_oGlobals.sGeoPath, MsgBoxStyle.Exclamation, "SIGOPRAM")
        Return False
    End Function

    ''' <summary>A path of the add-in (written with "\") with this system's folder separator.</summary>
    Public Function RutaLocal(ByVal sPath As String) As String
        If sPath Is Nothing Then Return Nothing
        Return sPath.Replace("\"c, System.IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>True when the file or folder exists.</summary>
    Public Function FileFolderExists(ByVal sPath As String) As Boolean
        Return System.IO.File.Exists(RutaLocal(sPath)) OrElse System.IO.Directory.Exists(RutaLocal(sPath))
    End Function

    ''' <summary>Inches of a text such as "2 1/2""" (whole part, a fraction, or both); 0 when it is not one.</summary>
    Private Function ParsePolegadas(ByVal sPolegadas As String) As Double
        If sPolegadas Is Nothing Then Return 0
        Dim s As String = Trim(Replace(Replace(Replace(sPolegadas, """", " "), "''", " "), "´´", " "))
        s = Trim(Replace(s, ",", "."))
        If s = "" Then Return 0
        Dim dTotal As Double = 0
        For Each sPart As String In s.Split(New Char() {" "c, "-"c}, StringSplitOptions.RemoveEmptyEntries)
            Dim iBar As Integer = sPart.IndexOf("/"c)
            Dim dNum, dDen As Double
            If iBar > 0 Then
                If Not Double.TryParse(sPart.Substring(0, iBar), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dNum) Then Return 0
                If Not Double.TryParse(sPart.Substring(iBar + 1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dDen) Then Return 0
                If dDen = 0 Then Return 0
                dTotal += dNum / dDen
            Else
                If Not Double.TryParse(sPart, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, dNum) Then Return 0
                dTotal += dNum
            End If
        Next
        Return dTotal
    End Function

End Module
