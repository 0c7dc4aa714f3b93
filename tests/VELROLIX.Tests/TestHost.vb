Imports System.Diagnostics
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports Mono.Data.Sqlite
Imports Xunit

''' <summary>
''' A sample project opened and started the way the host stand-in (stubs/ArcMap) does it: the project template
''' Datos/DefSimul/geo.mdb copied into a new folder Demo, the rows a test needs, then the document, the add-in's
''' extension and its registration. Job tests create their commands and tools through it.
''' </summary>
Friend Class TestHost

    Public ReadOnly GeoPath As String
    Public ReadOnly App As MxApplication
    Public ReadOnly AddIn As ArcMap.AddIn

    ''' <param name="sql">Statements run on the new geo.mdb before the host opens it (the sample rows).</param>
    ''' <param name="mdt">Text of the terrain grid MDT.asc (ESRI ASCII grid), if the job needs one.</param>
    Public Sub New(Optional sql As String = "", Optional mdt As String = Nothing)
        Dim sDir = Path.Combine(Path.GetTempPath(), "sigo_" & Guid.NewGuid().ToString("N"), "Demo")
        Directory.CreateDirectory(sDir)
        Directory.CreateDirectory(Path.Combine(sDir, "EPANET"))
        Directory.CreateDirectory(Path.Combine(sDir, "Temp"))
        GeoPath = Path.Combine(sDir, "geo.mdb")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Datos", "DefSimul", "geo.mdb"), GeoPath)
        If sql <> "" Then Execute(sql)
        If mdt IsNot Nothing Then File.WriteAllText(Path.Combine(sDir, "MDT.asc"), mdt)

        Dim oDoc As New MxDocument("Demo")
        ArcMap.Program.OpenGeodatabase(oDoc.Map, GeoPath)
        App = New MxApplication(oDoc)
        ' The host window (hWnd), the owner of the add-in's forms.
        App.MainWindow = New Form With {.Text = "Host", .StartPosition = FormStartPosition.Manual}
        App.MainWindow.Show()
        AddIn = New ArcMap.AddIn("VELROLIX", App)
        AddIn.StartExtensions(Nothing)
        AddIn.RegisterAll()
        oDoc.RaiseOpenDocument()
    End Sub

    ''' <summary>The command or tool of that ProgId, created and given OnCreate as the host does.</summary>
    Public Function Command(ByVal progId As String) As BaseCommand
        Dim oCmd As BaseCommand = AddIn.Create(progId)
        Assert.NotNull(oCmd)
        oCmd.OnCreate(App)
        Return oCmd
    End Function

    ''' <summary>
    ''' The host's select tool (Selection > Select Features) dragged on the map from x0 y0 to x1 y1 (a click when they
    ''' are the same point), with Shift adding to the selection.
    ''' </summary>
    Public Sub Selecciona(x0 As Double, y0 As Double, x1 As Double, y1 As Double, Optional bShift As Boolean = False)
        Dim oTool As New ArcMap.SelectTool()
        oTool.OnCreate(App)
        Dim aPx(1), aPy(1) As Integer
        For i As Integer = 0 To 1
            Dim p As ESRI.ArcGIS.Geometry.IPoint = New ESRI.ArcGIS.Geometry.Point
            p.PutCoords(If(i = 0, x0, x1), If(i = 0, y0, y1))
            App.Display.DisplayTransformation.FromMapPoint(p, aPx(i), aPy(i))
        Next
        Dim iShift As Integer = If(bShift, 1, 0)
        oTool.OnMouseDown(1, iShift, aPx(0), aPy(0))
        oTool.OnMouseMove(1, iShift, aPx(1), aPy(1))
        oTool.OnMouseUp(1, iShift, aPx(1), aPy(1))
    End Sub

    ''' <summary>Clicks a button of a form by its field name, as the user does.</summary>
    Public Shared Sub Pulsa(oForm As Form, sBoton As String)
        Dim oBtn As Button = CType(oForm.GetType.GetProperty(sBoton, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(oForm), Button)
        oBtn.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Closes the forms a job left open (the next test starts them anew); the host window is only hidden.</summary>
    Public Shared Sub CerrarFormularios()
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If f.Text = "Host" Then f.Hide() Else f.Close()
        Next
    End Sub

    ''' <summary>Runs SQL (SQLite) on the project's geo.mdb, outside the add-in.</summary>
    Public Sub Execute(ByVal sql As String)
        Using c As New SqliteConnection("Data Source=" & GeoPath), cmd = c.CreateCommand()
            c.Open()
            cmd.CommandText = sql
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The first column of the first row of a query on geo.mdb.</summary>
    Public Function Scalar(ByVal sql As String) As Object
        Using c As New SqliteConnection("Data Source=" & GeoPath), cmd = c.CreateCommand()
            c.Open()
            cmd.CommandText = sql
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Class

''' <summary>
''' Answers the modal boxes a job shows (MsgBox, InputBox, the add-in's own dialogs), in order: a DialogResult
''' presses the button with that result, a String is typed into the box's text field before OK. When the answers run
''' out, OK (or the only button) is pressed. Every box's caption and texts are kept in Seen.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly m_answers As Queue(Of Object)
    Private WithEvents m_timer As New Timer With {.Interval = 50}

    Public Sub New(ParamArray answers() As Object)
        m_answers = New Queue(Of Object)(answers)
        m_timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles m_timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not f.Modal OrElse Not f.Visible Then Continue For
            Dim lControls = AllControls(f)
            ' Mono's message box paints its text itself and keeps it in a private field.
            Dim oText = f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Seen.Add(f.Text & ": " & If(oText IsNot Nothing, CStr(oText.GetValue(f)),
                String.Join(" | ", lControls.Where(Function(c) TypeOf c Is Label OrElse TypeOf c Is TextBox).Select(Function(c) c.Text))))
            Dim oAnswer As Object = If(m_answers.Count > 0, m_answers.Dequeue(), DialogResult.OK)
            If TypeOf oAnswer Is String Then
                lControls.OfType(Of TextBox)().First().Text = CStr(oAnswer)
                oAnswer = DialogResult.OK
            End If
            Dim lButtons = lControls.OfType(Of Button)().ToList()
            Dim oButton = lButtons.FirstOrDefault(Function(b) b.DialogResult = CType(oAnswer, DialogResult))
            If oButton Is Nothing AndAlso lButtons.Count = 1 Then oButton = lButtons(0)
            If oButton IsNot Nothing Then oButton.PerformClick() Else f.DialogResult = CType(oAnswer, DialogResult)
        Next
    End Sub

    Private Shared Function AllControls(ByVal c As Control) As List(Of Control)
        Dim l As New List(Of Control)
        For Each child As Control In c.Controls
            l.Add(child)
            l.AddRange(AllControls(child))
        Next
        Return l
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_timer.Stop()
        m_timer.Dispose()
    End Sub

End Class

''' <summary>
''' A local stand-in server of stubs/ (WebServiceStandIn.exe, PVGISStandIn.exe) on a free port of 127.0.0.1, started
''' by the test that needs it and stopped when disposed (its stdin closes).
''' </summary>
Friend Class StandInServer
    Implements IDisposable

    Public ReadOnly Port As Integer
    Private ReadOnly m_proc As Process

    Public Sub New(ByVal exe As String)
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Port = CType(l.LocalEndpoint, Net.IPEndPoint).Port
        l.Stop()
        m_proc = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, exe) & """ " & Port & " 300") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True})
        Assert.StartsWith("listening", m_proc.StandardOutput.ReadLine())
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        m_proc.StandardInput.Close()
        m_proc.WaitForExit(5000)
    End Sub

End Class
