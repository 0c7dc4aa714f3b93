Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs

''' <summary>
''' Command that works in ArcMap/Map/PageLayout
'''</summary>
<ComClass(cmdAjustaRamal.ClassId, cmdAjustaRamal.InterfaceId, cmdAjustaRamal.EventsId), _
 ProgId("VELROLIX.cmdAjustaRamal")> _
Public NotInheritable Class cmdAjustaRamal
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identity of this command; changing it needs unregistering and registering again.
    ''' </summary>
    Public Const ClassId As String = "349ee9a2-55b2-4481-ab5e-9f99fa6a44fb"
    Public Const InterfaceId As String = "2d4244c0-797c-4362-8ec9-365af807671b"
    Public Const EventsId As String = "84027ac9-9001-42ec-8abe-a5fa7097f649"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registration adds the class to the ArcMap commands category.
    ''' </summary>
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)

        'Add any COM registration code after the ArcGISCategoryRegistration() call

    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)

        'Add any COM unregistration code after the ArcGISCategoryUnregistration() call

    End Sub

#Region "ArcGIS Component Category Registrar generated code"
    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' For example HKEY_CLASSES_ROOT\CLSID\{349ee9a2-55b2-4481-ab5e-9f99fa6a44fb}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    ''' <summary>
    ''' Required method for ArcGIS Component Category unregistration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#End Region
#End Region

    Public Sub New()
        MyBase.New()
        MyBase.m_category = "" 'localizable text 
        MyBase.m_caption = "Ajustar ramales a planta (Ejes_ZM)"  'localizable text
        ' The message warns that IDRamal must be filled in on Arcos, Nodos and Ejes_ZM.
        MyBase.m_message = "Mueve entidades de Arcos (R) y Nodos hacia Ejes_ZM. Los campos IDRamal en Arcos, Nodos y Ejes_ZM debe de estar informados."
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        ' Caption override keyed by the upper-cased ProgId VELROLIX.CMDAJUSTARAMAL.
        Dim sTmp As String = UCase("VELROLIX.cmdAjustaRamal")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sTmp)) Then
            MyBase.m_caption = g_oRegional.dControlTextDic.Item(UCase(sTmp))
        End If
        Try
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return Not (MyBase.Enabled)
            End If
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = hook
            ' Shares the application through g_App, which OnClick uses for the owner window.
            g_App = m_application
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' Feature classes are reloaded before the form is opened.
        g_oGlobalsArcGis.GetProjectFClasses(False)

        ' The selected network reaches the form only when it is created; later clicks do not
        ' pass it on.
        Dim s As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        ' A click with no open form creates and shows it; otherwise the open form is brought
        ' to the front.
        If theAjustaTrazadoForm Is Nothing OrElse theAjustaTrazadoForm.IsDisposed Then
            theAjustaTrazadoForm = New frmAjustaTrazado
            theAjustaTrazadoForm.sRed = s
            theAjustaTrazadoForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            ' Setting ArcMap as Win32 owner keeps the form above the ArcMap window.
            SetWindowLong(theAjustaTrazadoForm.Handle.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
        Else
            theAjustaTrazadoForm.Activate()
        End If
    End Sub
End Class
