' Defines an ArcMap command that opens or closes the longitudinal profile form for the network
' chosen in the shared simulations combo. COM registration adds the class to the MxCommands
' category, so ArcMap can list it. OnCreate stores the application hook and enables the command
' only inside ArcMap. Enabled also stays False until a global connection string exists. OnClick
' toggles a single shared form instance.
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports ESRI.ArcGIS.esriSystem
Imports System.Drawing
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.DataSourcesRaster
Imports System.Runtime.InteropServices
<ComClass(cmdPerfilesVentosasDesagues.ClassId, cmdPerfilesVentosasDesagues.InterfaceId, cmdPerfilesVentosasDesagues.EventsId), ProgId("VELROLIX.cmdPerfilesVentosasDesagues")> _
Public NotInheritable Class cmdPerfilesVentosasDesagues
    Inherits BaseCommand

    '
    ' Guids
    '
    Public Const ClassId As String = "179dad54-60d9-4692-8709-c17238f732ec"
    Public Const InterfaceId As String = "f1dbf143-b520-49de-b939-5e706cb973d7"
    Public Const EventsId As String = "3cd3bc4d-d32d-4835-9f3a-7cc50e14e266"

    '
    ' Local variables
    '
    Private m_application As IApplication
    '
    ' Component Category Registration
    '
    <ComRegisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub
    <ComUnregisterFunction(), ComVisibleAttribute(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces give literal braces around the GUID, so the key reads like
        ' HKEY_CLASSES_ROOT\CLSID\{179dad54-60d9-4692-8709-c17238f732ec} for this class.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

#Region "Overridden Class Methods"
    Public Sub New()
        Dim sCodConmando As String
        m_category = "" 'localizable text 
        m_caption = "Perfiles Longitudinales" 'localizable text

        m_message = "Realiza el trazado 3D aproximado de la tuberia y ubicación de ventosas y desagues" 'localizable text
        m_toolTip = "" 'localizable text 
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_MyCommand")
        ' The uppercased ProgId is the key into the regional text dictionary; a matching entry
        ' replaces the default caption.
        sCodConmando = UCase("VELROLIX.cmdPerfilesVentosasDesagues")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sCodConmando)) Then
            m_caption = g_oRegional.dControlTextDic(UCase(sCodConmando))
        End If
        Try
            'load optional icon 
            'NOTE: make sure your bitmap image is 16x16 and the icon is
            'included in your project as an embedded resource
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            ' The icon comes from an embedded resource named after the class,
            ' "cmdPerfilesVentosasDesagues.bmp". If loading fails, the error is only traced and
            ' the command has no icon.
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        ' With a null hook the method returns early, leaving m_application and m_enabled as they
        ' were.
        If hook Is Nothing Then Return
        m_application = hook

        If TypeOf hook Is IMxApplication Then
            m_enabled = True

        Else
            m_enabled = False
        End If

    End Sub
    Public Overrides Sub OnClick()
        Dim sAliasCC As String

        ' When no simulation is selected the result is Nothing and the click does nothing.
        sAliasCC = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        If (Not sAliasCC Is Nothing) Then
            ' Whether the form opens or closes depends only on whether the shared form reference
            ' is set.
            If theVentosasDesaguesForm Is Nothing Then
                theVentosasDesaguesForm = New frmVentosasDesagues
                theVentosasDesaguesForm.m_aRed = sAliasCC
                theVentosasDesaguesForm.Show(New Win32HWNDWrapper(g_App.hWnd))
                g_App = m_application
                ' Setting GWL_HWNDPARENT makes the ArcMap window the owner of the form's window.
                SetWindowLong(theVentosasDesaguesForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
            Else
                theVentosasDesaguesForm.Close()
                ' Clearing the reference after Close lets the next click build a new form.
                theVentosasDesaguesForm = Nothing
            End If
        End If


    End Sub


    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' Without a connection string the command stays disabled; otherwise the base value set
            ' in OnCreate applies.
            If g_oGlobals.sConnString Is Nothing Then
                Return False
            Else
                Return MyBase.Enabled
            End If
        End Get

    End Property
#End Region
End Class
