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
<ComClass(cmdAjustaPMin.ClassId, cmdAjustaPMin.InterfaceId, cmdAjustaPMin.EventsId), _
 ProgId("VELROLIX.cmdAjustaPMin")> _
Public NotInheritable Class cmdAjustaPMin
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs are the COM identity written to the registry; changing any of them means
    ''' unregistering and registering the command again, or ArcMap keeps pointing at the old
    ''' class.
    ''' </summary>
    Public Const ClassId As String = "47fcba31-f136-4fe0-ad83-478dc0e8d2bd"
    Public Const InterfaceId As String = "438b8f3d-3f4a-4e7b-a538-eb1f0f6da5c0"
    Public Const EventsId As String = "e01de5b6-e0db-4a8e-bd4a-eddb53634e8e"
#End Region

    Private m_application As IApplication


#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Runs at COM registration and places the class in the ArcMap commands category, which is
    ''' what makes ArcMap list it as a toolbar command.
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
        ' The doubled braces are literal braces, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{47fcba31-f136-4fe0-ad83-478dc0e8d2bd}.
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
        MyBase.m_caption = "Ajustar Presiones de Consigna" 'localizable text
        MyBase.m_message = "Ajustar Presiones de Consigna" 'localizable text 
        MyBase.m_toolTip = "" 'localizable text
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        ' The dictionary is keyed by the upper-cased ProgId, here VELROLIX.CMDAJUSTAPMIN; with
        ' no entry the Spanish caption stays.
        Dim sTmp As String = UCase("VELROLIX.cmdAjustaPMin")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sTmp)) Then
            MyBase.m_caption = g_oRegional.dControlTextDic.Item(UCase(sTmp))
        End If
        Try
            ' The bitmap is an embedded resource named after the class, so renaming the class
            ' means renaming cmdAjustaPMin.bmp; a missing resource is only traced and the
            ' button shows no image.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            End If
            Return MyBase.Enabled
        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = hook
            ' Enabled only when hosted by ArcMap; with a null hook m_enabled keeps its base
            ' value.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' Reloads the project feature classes before the form works on the selected network.
        g_oGlobalsArcGis.GetProjectFClasses(False)

        Dim s As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        ' Nothing means no network is selected in the combo, and the click then does nothing.
        If Not s Is Nothing Then
            'Modafegit 7/2/11: Posio els altres formularis dues barres amb el nom de l'ArcMap.
            'Afegim dues linies que ho corregeixen.
            If (g_oLicense.bDemoMode) Then
                ' In demo mode a network rejected by CheckMododemo stops the command before
                ' any form is opened.
                If (Not (CheckMododemo(s))) Then
                    Exit Sub
                End If
            End If

            ' One shared form instance is reused across clicks; later clicks only switch it to
            ' the newly selected network.
            If theAjustaPminForm Is Nothing Then
                theAjustaPminForm = New frmAjustaPMin
                theAjustaPminForm.m_aRed = s
                ' g_App is not assigned in this class, so this relies on another command's
                ' OnCreate having set it.
                theAjustaPminForm.Show(New Win32HWNDWrapper(g_App.hWnd))
                ' Makes the ArcMap main window the Win32 owner, so the form stays above ArcMap
                ' and is minimised with it.
                SetWindowLong(theAjustaPminForm.Handle.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
            Else
                theAjustaPminForm.m_aRed = s
                ' Hiding first lets Show with an owner run again on a form that is still open.
                theAjustaPminForm.Visible = False
                theAjustaPminForm.Show(New Win32HWNDWrapper(g_App.hWnd))
                SetWindowLong(theAjustaPminForm.Handle.ToInt32(), GWL_HWNDPARENT, m_application.hWnd)
            End If
            'Modfegit 7/2/11
        End If
    End Sub
End Class
