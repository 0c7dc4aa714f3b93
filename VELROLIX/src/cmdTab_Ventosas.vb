' An ArcMap command that toggles frmTab_Ventosas: when no form is held, a click creates it and
' shows it owned by the application window, and otherwise the click closes it and drops the
' reference. OnCreate stores the hook in m_application and the global g_App and, under ArcMap,
' sets g_oGlobalsArcGis.oMxDoc. OnClick relies on both being set first. The caption can come from
' the regional text dictionary, and Enabled requires a connection string.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Drawing


<ComClass(cmdTab_Ventosas.ClassId, cmdTab_Ventosas.InterfaceId, cmdTab_Ventosas.EventsId), _
 ProgId("VELROLIX.cmdTab_Ventosas")> _
Public NotInheritable Class cmdTab_Ventosas
Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "4eaa959c-a067-4ef9-97e8-42dcb926a561"
    Public Const InterfaceId As String = "b2b88190-1f49-4da0-a5b1-39ede49c2d03"
    Public Const EventsId As String = "aa425e28-6fb8-496b-b96b-a6ad04c74a1f"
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
        ' Writes the CLSID key for this class into the ArcMap command category.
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
        MyBase.m_caption = "Tabla: Ventosas"
        MyBase.m_message = "Tabla: Ventosas"
        MyBase.m_toolTip = "Tabla: Ventosas"
        MyBase.m_name = ""
        Try
            ' The key is uppercased, so entries must be stored as VELROLIX.CMDTAB_VENTOSAS. No
            ' bitmap is loaded for this command.
            Dim sKey As String = "VELROLIX.cmdTab_Ventosas"
            ' Only the caption is localized. Any exception from g_oRegional is traced under the
            ' "Invalid Bitmap" label even though no bitmap is involved.
            If g_oRegional.dControlTextDic.ContainsKey(UCase(sKey)) Then
                MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sKey))
            End If
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get


            ' Off without a connection string; otherwise it follows the m_enabled flag from
            ' OnCreate.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled

            End If

        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = CType(hook, IApplication)
            ' Overwrites the shared g_App that OnClick passes as owner.
            g_App = m_application
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
                ' The document goes into a shared global that other commands also set.
                g_oGlobalsArcGis.oMxDoc = (m_application.Document)
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()

        ' A held reference means the click closes that form and clears the reference, so the next
        ' click opens a fresh one.
        If theTab_VentosasForm Is Nothing Then
            theTab_VentosasForm = New frmTab_Ventosas
            ' Show with a handle wrapper makes the application window the .NET owner, which
            ' depends on g_App already being set by OnCreate.
            theTab_VentosasForm.Show(New Win32HWNDWrapper(g_App.hWnd))

            ' GWL_HWNDPARENT also sets the native owner to the application
            ' window.
            SetWindowLong(theTab_VentosasForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
        Else
            theTab_VentosasForm.Close()
            theTab_VentosasForm = Nothing

        End If


    End Sub
End Class
