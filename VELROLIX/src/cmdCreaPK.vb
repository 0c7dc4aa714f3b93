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
<ComClass(cmdCreaPK.ClassId, cmdCreaPK.InterfaceId, cmdCreaPK.EventsId), _
 ProgId("VELROLIX.cmdCreaPK")> _
Public NotInheritable Class cmdCreaPK
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identity of this command; any change requires re-registration.
    ''' </summary>
    Public Const ClassId As String = "375edd6c-052e-4711-9e2d-09510af102c7"
    Public Const InterfaceId As String = "0d712a96-b98c-45e3-ace3-63a65b483d72"
    Public Const EventsId As String = "365ff601-59ba-4785-86bb-3ee86a0f079a"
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
        ' For example HKEY_CLASSES_ROOT\CLSID\{375edd6c-052e-4711-9e2d-09510af102c7}; the
        ' doubled braces are literal.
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
        MyBase.m_caption = "Crea capa de Pks"  'localizable text
        MyBase.m_message = "Crea Capa de Pks" 'localizable text 
        MyBase.m_toolTip = "Crea Capa de Pks"  'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        ' Caption override keyed by the upper-cased ProgId VELROLIX.CMDCREAPK; without an
        ' entry the Spanish caption stays.
        Dim sTmp As String = UCase("VELROLIX.cmdCreaPK")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sTmp)) Then
            MyBase.m_caption = g_oRegional.dControlTextDic.Item(UCase(sTmp))
        End If

        Try
            ' A missing cmdCreaPK.bmp resource is only traced and leaves the button without an
            ' image.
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
            ' OnClick uses g_App for both the form owner and the Win32 parent, so it must be
            ' set here first.
            g_App = m_application
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' No network selection and no feature class reload are needed to open this form.
        If theFrmCreapKForm Is Nothing OrElse theFrmCreapKForm.IsDisposed Then
            theFrmCreapKForm = New frmCreaPK
            ' The first click creates and shows a shared form; the next click closes it and
            ' clears the reference.
            theFrmCreapKForm.Show(New Win32HWNDWrapper(g_App.hWnd))
            ' Gives the form ArcMap as Win32 owner, so it stays above ArcMap and is minimised
            ' with it.
            SetWindowLong(theFrmCreapKForm.Handle.ToInt32(), GWL_HWNDPARENT, g_App.hWnd)
        Else
            theFrmCreapKForm.Close()
            theFrmCreapKForm = Nothing
        End If

    End Sub
End Class
