Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.ADF
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase

''' <summary>
''' Command that opens the drains table window. The open instance is held in theTab_DesaguesForm.
''' </summary>
<ComClass(cmdTab_Desagues.ClassId, cmdTab_Desagues.InterfaceId, cmdTab_Desagues.EventsId), _
ProgId("VELROLIX.cmdTab_Desagues")> _
Public NotInheritable Class cmdTab_Desagues
    Inherits BaseCommand
    Public Const ClassId As String = "e8220133-55a5-45c4-9343-6feca932af4d"
    Public Const InterfaceId As String = "75502e3a-461f-4ed1-8beb-d0d68b9bed81"
    Public Const EventsId As String = "2ccdffd2-9173-490e-bccd-53496f1581e8"

    'a reference to the application object
    Dim m_application As IApplication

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
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        MyBase.m_category = "" 'localizable text
        MyBase.m_caption = "Tabla: Desagues"  'localizable text
        MyBase.m_message = "Tabla: Desagues"  'localizable text
        MyBase.m_toolTip = "Tabla: Desagues"  'localizable text
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")

        Try
            ' The caption can be replaced by regional text keyed by the upper-cased ProgId, here
            ' VELROLIX.CMDTAB_DESAGUES. When the key is absent the default caption stays. Any
            ' exception is only traced, so construction still succeeds.
            Dim sCod As String = "VELROLIX.cmdTab_Desagues"
            If g_oRegional.dControlTextDic.ContainsKey(UCase(sCod)) Then MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sCod))
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then Return False
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Exit Sub
        End If

        ' The cast comes before the ArcMap check, so a hook that is not an IApplication throws
        ' here.
        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            MyBase.m_enabled = True
        Else
            MyBase.m_enabled = False
        End If
    End Sub

    Public Overrides Sub OnClick()

        If theTab_DesaguesForm Is Nothing Then
            theTab_DesaguesForm = New FrmTab_Desagues()
            ' Shown modeless, owned by ArcMap's window through the HWND wrapper, so ArcMap stays
            ' usable while the table is open.
            theTab_DesaguesForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            ' GWL_HWNDPARENT sets ArcMap as owner at Win32 level as well, so the
            ' window stays above ArcMap and minimizes with it.
            SetWindowLong(theTab_DesaguesForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
        Else
            theTab_DesaguesForm.Close()
            theTab_DesaguesForm = Nothing
        End If
    End Sub


End Class
