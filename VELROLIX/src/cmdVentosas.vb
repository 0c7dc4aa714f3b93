' An ArcMap command captioned "Dimensionar Ventosas" that registers itself in the ArcMap command
' category and loads an icon named after the class. OnCreate turns it on only under ArcMap. Unlike
' the table commands, it does not override Enabled, so no connection-string check applies. It also
' sets neither g_App nor the shared document.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Drawing

<ComClass(cmdVentosas.ClassId, cmdVentosas.InterfaceId, cmdVentosas.EventsId), _
 ProgId("VELROLIX.cmdVentosas")> _
Public NotInheritable Class cmdVentosas
Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    Public Const ClassId As String = "57629938-cc1e-4fda-9c0f-00d6d1499b8b"
    Public Const InterfaceId As String = "4a32cf25-2419-4bf6-b740-ad27e70567d7"
    Public Const EventsId As String = "2edeade5-453e-4eb7-a7c6-0dcf8f60f304"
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

    ''' <summary>
    ''' Builds the CLSID key from the class GUID and registers it in the ArcMap command category.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub
#End Region

    ''' <summary>
    ''' Set only in OnCreate, from the hook.
    ''' </summary>
    Private m_application As IApplication

    Public Sub New()
        MyBase.m_category = ""
        MyBase.m_caption = "Dimensionar Ventosas"
        MyBase.m_message = ""
        MyBase.m_toolTip = ""
        MyBase.m_name = ""
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' Expects an embedded cmdVentosas.bmp. A missing resource is only traced and leaves
            ' the command without an icon.
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            ' Throws if the hook is not an IApplication, before the ArcMap check runs.
            m_application = CType(hook, IApplication)


            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                ' This flag alone decides availability, since the base Enabled is not overridden
                ' here.
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()

    End Sub
End Class
