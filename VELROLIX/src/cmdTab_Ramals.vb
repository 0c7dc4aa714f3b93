' An ArcMap command that opens a single non-modal frmTab_Ramals window for the network currently
' chosen in the shared theRedesListCtrl.cbxSimuls combo. OnCreate stores the hook both in
' m_application and in the global g_App. Under ArcMap it also puts the document into
' g_oGlobalsArcGis.oMxDoc. OnClick depends on that order, because it uses g_App and m_application
' for the window owner. The caption can be replaced from the regional text dictionary, and Enabled
' requires a connection string.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Drawing


<ComClass(cmdTab_Ramals.ClassId, cmdTab_Ramals.InterfaceId, cmdTab_Ramals.EventsId), _
 ProgId("VELROLIX.cmdTab_Ramals")> _
Public NotInheritable Class cmdTab_Ramals
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "798f9f30-0f92-470a-b226-3932765e6e74"
    Public Const InterfaceId As String = "bf2e6c08-1e7c-4ada-b46c-5a8cc9ce98a4"
    Public Const EventsId As String = "327b76c0-20dc-404e-b3d0-1f51773e6c79"
#End Region

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        'Register the command with all ArcGIS applications.
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        'Un-register the command with all ArcGIS applications.
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' Builds the CLSID registry key from the class GUID and adds the command to the ArcMap
        ' command category.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    Private m_application As IApplication

    Public Sub New()
        MyBase.m_category = ""
        MyBase.m_caption = "Tabla: Nombre Ramales"
        MyBase.m_message = "Tabla: Nombre Ramales"
        MyBase.m_toolTip = "Tabla: Nombre Ramales"
        MyBase.m_name = ""
        Try
            ' The key is uppercased, so dictionary entries must be stored as
            ' VELROLIX.CMDTAB_RAMALS. Only the caption is localized; message and tooltip stay
            ' as set above.
            Dim sKey As String = "VELROLIX.cmdTab_Ramals"
            ' Caption lookup and bitmap load share one Try. If the dictionary access throws, the
            ' bitmap is skipped too, and the failure is traced under the "Invalid Bitmap" label.
            If g_oRegional.dControlTextDic.ContainsKey(UCase(sKey)) Then
                MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sKey))
            End If
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            ' g_App is shared by every command that sets it. The value from the most recent
            ' OnCreate is the one OnClick uses for the owner handle.
            g_App = m_application
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
                ' Also a shared global, so each command's OnCreate under ArcMap overwrites the
                ' previous document reference.
                g_oGlobalsArcGis.oMxDoc = (m_application.Document)
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()

        Dim sRedSelected As String

        ' Read on every click, but only a newly created form receives it. An already open form
        ' keeps the network it was opened with.
        sRedSelected = ModF.getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls)

        If theTab_RamalsForm Is Nothing Then
            theTab_RamalsForm = New frmTab_Ramals
            ' Assigned before Show, so the value is already set when the form loads.
            theTab_RamalsForm.m_sRed = sRedSelected
            theTab_RamalsForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            ' GWL_HWNDPARENT makes the application window the native owner, so the
            ' table stays above it and minimizes with it.
            SetWindowLong(theTab_RamalsForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
        ElseIf theTab_RamalsForm.IsDisposed Then
            ' A form the user has closed is only forgotten here, so this click opens nothing. The
            ' next click builds a fresh form.
            theTab_RamalsForm = Nothing
        Else
            ' The form is still alive, so it is brought to the front instead of opening a second
            ' copy.
            theTab_RamalsForm.Activate()

        End If


    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get


            ' Off without a connection string; otherwise it follows the m_enabled flag set in
            ' OnCreate.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled

            End If

        End Get
    End Property

End Class
