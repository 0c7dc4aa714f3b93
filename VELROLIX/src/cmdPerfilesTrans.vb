Imports ESRI.ArcGIS.ADF.CATIDs
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports System.IO
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
''' <summary>
''' Command that opens the cross-section profiles window for the network chosen in the networks
''' combo.
''' </summary>
<ComClass(cmdPerfilesTrans.ClassId, cmdPerfilesTrans.InterfaceId, cmdPerfilesTrans.EventsId), _
 ProgId("VELROLIX.cmdPerfilesTrans")> Public NotInheritable Class cmdPerfilesTrans
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    ' These  GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "4e489407-f4f9-47a4-b5ac-dccc2630649c"
    Public Const InterfaceId As String = "83428b97-6c0c-4e62-86ca-a0d3c6d1e6a9"
    Public Const EventsId As String = "a81bb5b0-27e4-4ef4-a307-e8784823c22c"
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
        MyBase.m_caption = "Perfiles Transversales"  'localize text 
        MyBase.m_message = "Perfiles Transversales" 'localize text to description/objective of tool
        MyBase.m_toolTip = "Perfiles Transversales"
        MyBase.m_name = "" 'unique id, non-localizable 

        Try
            ' The caption is looked up under the key for cmdPerfilesTrans. The message and
            ' tooltip always keep their default text.
            Dim sControlName = "VELROLIX.cmdPerfilesTrans"
            If g_oRegional.dControlTextDic.ContainsKey(UCase(sControlName)) Then MyBase.m_caption = g_oRegional.dControlTextDic(UCase(sControlName))

            'To incorporate a bitmap:
            'Add the 16x16 bitmap to the Visualstudio.net project
            'Change the "Build Action" of the bitmap to "Embedded Resource"
            'The name of the bitmap file will be used for the "resource" and should be used as the bitmapResourceName
            ' Everything else is automatically created by Visualstudio.net
            Dim bitmapResourceName As String = Me.GetType().Name & ".bmp"
            MyBase.m_bitmap = New Drawing.Bitmap(Me.GetType(), bitmapResourceName)

        Catch ex As Exception
            ' A missing bitmap is only traced, and the command still loads without an icon.
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try


    End Sub
#End Region

#Region "Overridden Class Methods"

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
                ' The document is cached in the shared global only when running in ArcMap.
                g_oGlobalsArcGis.oMxDoc = m_application.Document
            Else
                MyBase.m_enabled = False
            End If
        End If

    End Sub

    ''' <summary>
    ''' Occurs when this command is clicked
    ''' </summary>
    Public Overrides Sub OnClick()

        ' The chosen network is read on every click, including clicks that close the form.
        Dim aRed = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        ' A click while a form is referenced closes it and drops the reference. The next click then
        ' creates and shows a new form.
        If thePerfilesTransForm Is Nothing Then
            thePerfilesTransForm = New frmPerfilesTrans
            ' The network is set before Show because the form's Load event runs during Show.
            thePerfilesTransForm.m_aRed = aRed
            thePerfilesTransForm.Show(New ModGenerals.Win32HWNDWrapper(g_App.hWnd))

            ' Makes the ArcMap window the owner at the Win32 level, so the form stays above it.
            SetWindowLong(thePerfilesTransForm.Handle.ToInt32, ModGenerals.GWL_HWNDPARENT, m_application.hWnd)
        Else
            thePerfilesTransForm.Close()
            thePerfilesTransForm = Nothing
        End If
    End Sub

#End Region

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            'Determine if this tool should be enabled based upon the application's state
            'The App checks other conditions 
            If (g_oGlobals.sConnString Is Nothing) Then
                Enabled = False
            Else
                'Gets the application's enabled state
                Enabled = MyBase.Enabled
            End If
        End Get
    End Property



End Class
