Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms
Imports ESRI.ArcGIS.Controls
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Carto

<ComClass( _
     cmdTab_Goteros.ClassId, cmdTab_Goteros.InterfaceId, cmdTab_Goteros.EventsId _
     ), _
 ProgId("VELROLIX.cmdTab_Goteros")> Partial Public NotInheritable Class cmdTab_Goteros
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

    ''' <summary>
    ''' Event source for the ArcMap document.
    ''' </summary>
    Private m_docEvents As IDocumentEvents_Event

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "c0eadeca-ec7f-46cd-8909-ba684e046d7e"
    Public Const InterfaceId As String = "183b32f5-8bcb-4e0e-bb47-e2dc537f0373"
    Public Const EventsId As String = "c2a93ee4-70ef-4bb6-bf64-a3bc452a71e3"
#End Region

    Private m_application As ESRI.ArcGIS.Framework.IApplication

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

#Region "ArcGIS Component Category Registrar generated code"
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

#Region "Class Constructor"
    Public Sub New()
        MyBase.m_category = "" 'localize text
        MyBase.m_caption = "Tabla: Goteros"  'localize text 
        MyBase.m_message = "" 'localize text to description/objective of tool
        MyBase.m_toolTip = ""
        MyBase.m_name = "" 'unique id, non-localizable 
        ' Only the caption is localized, and this command loads no bitmap.
        Dim sControlName = UCase("VELROLIX.cmdTab_Goteros")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sControlName)) Then MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sControlName))
    End Sub
#End Region

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            'Determine if this tool should be enabled based upon the application's state
            'The App checks other conditions 
            If (g_oGlobals.sConnString Is Nothing) Then
                'Gets the application's enabled state
                Enabled = False
            Else
                'Gets the application's enabled state
                Enabled = MyBase.Enabled
            End If
        End Get
    End Property

    ''' <summary>
    ''' Occurs when this command is created
    ''' </summary>
    ''' <param name="hook">Instance of the application</param>
    Public Overrides Sub OnCreate(ByVal hook As Object)
        If (Not hook Is Nothing) Then
            m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
            g_App = m_application
            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
                ' The shared document global is set only under ArcMap. Otherwise it keeps whatever
                ' another command stored.
                g_oGlobalsArcGis.oMxDoc = m_application.Document
            Else
                MyBase.m_enabled = False
            End If
        End If
        ' Runs even when the hook is missing or is not ArcMap. In that case it receives the
        ' document already held in the shared global.
        SetUpDocumentEvent(g_oGlobalsArcGis.oMxDoc)
    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()

        ' Only one drippers window is opened. While the form is referenced, further clicks do
        ' nothing.
        If theTab_GoterosForm Is Nothing Then
            theTab_GoterosForm = New frmTab_Goteros
            theTab_GoterosForm.Show(New ModGenerals.Win32HWNDWrapper(g_App.hWnd))

            SetWindowLong(theTab_GoterosForm.Handle.ToInt32, ModGenerals.GWL_HWNDPARENT, m_application.hWnd)
        End If
    End Sub

    ''' <summary>
    ''' A new document leaves the drippers form and its reference untouched.
    ''' </summary>
    Public Sub OnNewDocument()

    End Sub
End Class
