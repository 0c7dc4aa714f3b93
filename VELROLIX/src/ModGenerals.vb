Option Compare Text

Imports System.IO
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

''' <summary>
''' General helpers: the owner window of the add-in's forms, writing text files and the document
''' events of the commands.
''' </summary>
Module ModGenerals

    ''' <summary>Index of SetWindowLong that sets the owner (parent) window of a top-level window.</summary>
    Public Const GWL_HWNDPARENT As Integer = -8

    Public Enum SetWindowLongConsts
        GWL_WNDPROC = -4
        GWL_HWNDPARENT = -8
        GWL_STYLE = -16
        GWL_EXSTYLE = -20
    End Enum

    ''' <summary>
    ''' A window handle (the host window, g_App.hWnd) as the owner of a form: Form.Show(owner). It is
    ''' cGlobalsArcMap.Win32Window under the name these callers use, taking the Integer hWnd too.
    ''' </summary>
    Public Class Win32HWNDWrapper
        Inherits cGlobalsArcMap.Win32Window

        Public Sub New(ByVal handle As IntPtr)
            MyBase.New(handle)
        End Sub

        Public Sub New(ByVal hWnd As Integer)
            MyBase.New(New IntPtr(hWnd))
        End Sub
    End Class

    ''' <summary>
    ''' With GWL_HWNDPARENT makes the window dwNewLong the owner of the form hWnd, so the form stays
    ''' above the host window and closes with it. Both windows are this process's forms: there is
    ''' no system call here, the owner is set through Windows Forms. Returns the handle of the
    ''' owner before (0 when it had none or the call does not apply).
    ''' </summary>
    Public Function SetWindowLong(ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
        If nIndex <> GWL_HWNDPARENT Then Return 0
        Dim oForm As System.Windows.Forms.Form = TryCast(System.Windows.Forms.Control.FromHandle(New IntPtr(hWnd)), System.Windows.Forms.Form)
        If oForm Is Nothing Then Return 0
        Dim iBefore As Integer = 0
        If Not oForm.Owner Is Nothing Then iBefore = oForm.Owner.Handle.ToInt32
        Dim oOwner As System.Windows.Forms.Form = Nothing
        If dwNewLong <> 0 Then
            Dim oControl As System.Windows.Forms.Control = System.Windows.Forms.Control.FromHandle(New IntPtr(dwNewLong))
            If Not oControl Is Nothing Then oOwner = oControl.FindForm
        End If
        If oOwner Is oForm Then Return iBefore
        If Not oForm.Owner Is oOwner Then oForm.Owner = oOwner
        Return iBefore
    End Function

    ''' <summary>Appends sText and a line end to the file (created when missing) in the named encoding ("ASCII", "UTF-8", ...).</summary>
    Public Sub WriteLineInFile(ByVal sFile As String, ByVal sText As String, Optional ByVal sEncoding As String = "UTF-8")
        Dim oEncoding As System.Text.Encoding
        Select Case UCase(Trim(sEncoding))
            Case "", "DEFAULT" : oEncoding = System.Text.Encoding.Default
            Case "ASCII" : oEncoding = System.Text.Encoding.ASCII
            Case "UTF8", "UTF-8" : oEncoding = New System.Text.UTF8Encoding(False)
            Case Else : oEncoding = System.Text.Encoding.GetEncoding(sEncoding)
        End Select
        File.AppendAllText(RutaLocal(sFile), sText & vbCrLf, oEncoding)
    End Sub

    Private m_oDocumentEvents As IDocumentEvents_Event

    ''' <summary>
    ''' Listens to the document once for all the commands: a new or opened document is another
    ''' project, so the projects read so far are dropped and the network selector is refilled.
    ''' </summary>
    Public Sub SetUpDocumentEvent(ByVal myDocument As IDocument)
        Dim oEvents As IDocumentEvents_Event = TryCast(myDocument, IDocumentEvents_Event)
        If oEvents Is Nothing OrElse oEvents Is m_oDocumentEvents Then Exit Sub
        If Not m_oDocumentEvents Is Nothing Then
            RemoveHandler m_oDocumentEvents.NewDocument, AddressOf OnDocumentChanged
            RemoveHandler m_oDocumentEvents.OpenDocument, AddressOf OnDocumentChanged
        End If
        m_oDocumentEvents = oEvents
        AddHandler m_oDocumentEvents.NewDocument, AddressOf OnDocumentChanged
        AddHandler m_oDocumentEvents.OpenDocument, AddressOf OnDocumentChanged
    End Sub

    Private Sub OnDocumentChanged()
        If Not gm_dicProjectes Is Nothing Then gm_dicProjectes.Clear()
        FillToolbarRedesList()
    End Sub

End Module
