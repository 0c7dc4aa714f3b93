' Two COM-registered ArcMap add-ins provide an "Acerca de SIGOPRAM" entry: a command that opens
' the frmCopyRight form, and a menu that holds that command. When the assembly is registered for
' COM, each class adds its own CLSID key to an ArcMap component category. The command goes under
' MxCommands and the menu under MxCommandBars. The menu finds the command only through the ProgId
' text "VELROLIX.cmdCopyRight", so that attribute and the menu's AddItem string must stay
' identical. The command turns itself on only when its hook is an ArcMap application.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Geodatabase
#End Region

''' <summary>
''' Esta clase determina acerca de la herramienta SIGOPRAM
''' </summary>
''' <remarks></remarks>
<ComClass(cmdCopyRight.ClassId, cmdCopyRight.InterfaceId, cmdCopyRight.EventsId), _
 ProgId("VELROLIX.cmdCopyRight")> _
Public NotInheritable Class cmdCopyRight
    Inherits BaseCommand
    ''' <summary>
    ''' ComClass emits this as the class GUID, so registerType.GUID in the registration helpers
    ''' returns it; changing it registers the command under a new CLSID key.
    ''' </summary>
    Public Const ClassId As String = "325a33e3-05d1-4667-b65e-646d73473fe2"
    Public Const InterfaceId As String = "1840087b-94af-457b-9e15-cb66295622df"
    Public Const EventsId As String = "ece884b3-5151-4507-97c9-5269db74c513"

    'a reference to the application object
    Dim m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' COM registration calls this with this class's Type; it only forwards to the category helper
    ''' below.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces escape to literal braces, giving HKEY_CLASSES_ROOT\CLSID\{guid}, the
        ' key form MxCommands.Register takes.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region

    ''' <summary>
    ''' Fills the BaseCommand display fields; the caption and status message share one text, and the
    ''' category, tooltip and name are left empty.
    ''' </summary>
    Public Sub New()
        MyBase.m_category = "" 'localizable text 
        MyBase.m_caption = "Acerca de SIGOPRAM" 'localizable text 
        MyBase.m_message = "Acerca de SIGOPRAM" 'localizable text 
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = ""  'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")
        Try

        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    ''' <summary>
    ''' ArcGIS calls this with the host application; a Nothing hook returns early, leaving
    ''' m_application unset and m_enabled untouched.
    ''' </summary>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        ' CType throws InvalidCastException if the hook does not implement IApplication, so the
        ' enable check below is never reached for such a hook.
        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    ''' <summary>
    ''' ShowDialog blocks until the form closes, with the shared ArcMapOwner as its owner window; a
    ''' new form is built on every click.
    ''' </summary>
    Public Overrides Sub OnClick()
        Dim f As New frmCopyRight
        f.ShowDialog(g_oGlobalsArcGis.ArcMapOwner)
    End Sub

End Class
''' <summary>
''' Se crea el menu para la opcion Acerca de SIGOPRAM.
''' </summary>
''' <remarks></remarks>
<ComClass(mnuAbout.ClassId, mnuAbout.InterfaceId, mnuAbout.EventsId), _
 ProgId("VELROLIX.mnuAbout")> _
Public NotInheritable Class mnuAbout
    Inherits BaseMenu
    ''' <summary>
    ''' COM identity of the menu, read back through registerType.GUID by the helpers below.
    ''' </summary>
    Public Const ClassId As String = "db76992e-c2a9-401a-9ab1-e6ffae1a39f3"
    Public Const InterfaceId As String = "cba2132c-3635-4144-9ed7-d5f8f79ad15d"
    Public Const EventsId As String = "7b4f814a-347d-445f-a715-e1026cf52b4d"

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' Menus register under MxCommandBars rather than MxCommands, so ArcMap lists this class as
        ' a command bar.
        MxCommandBars.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        ' The item is resolved by ProgId, so it must match the ProgId attribute on cmdCopyRight
        ' exactly.
        MyBase.AddItem("VELROLIX.cmdCopyRight")

    End Sub

    ''' <summary>
    ''' Caption and Name both return the same fixed text.
    ''' </summary>
    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Acerca de SIGOPRAM"
        End Get
    End Property

    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Acerca de SIGOPRAM"
        End Get
    End Property
End Class
