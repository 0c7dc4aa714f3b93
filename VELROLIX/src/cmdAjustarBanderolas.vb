' An ArcMap command that reads the simulation selected in a shared combo box and passes it to
' g_oGlobalsArcGis.AjustarBanderolas. COM register and unregister hooks add the class to ArcMap's
' command category under its CLSID key. OnCreate stores the hosting application in globals, which
' OnClick later relies on, so OnCreate must run first.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.ArcMapUI


<ComClass(cmdAjustarBanderolas.ClassId, cmdAjustarBanderolas.InterfaceId, cmdAjustarBanderolas.EventsId), _
ProgId("VELROLIX.cmd_MoverBanderolas")> _
Public NotInheritable Class cmdAjustarBanderolas
    Inherits BaseCommand

    Public Const ClassId As String = "c8788d9d-8ad7-4c35-911a-ab8adc3f89f8"
    Public Const InterfaceId As String = "a4580831-4903-4bee-8a70-46d107a9c1d3"
    Public Const EventsId As String = "4ac973cc-09bc-4307-8ff5-85d5dc5c1821"

    <ComRegisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)

        ArcGISCategoryRegistration(registerType)

    End Sub
    <ComUnregisterFunction()> _
    <ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)

        ArcGISCategoryUnregistration(registerType)

    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces print literal braces, so the GUID c8788d9d-... yields
        ' HKEY_CLASSES_ROOT\CLSID\{c8788d9d-...}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)

    End Sub

    Private m_application As ESRI.ArcGIS.Framework.IApplication

    Public Sub New()
        Me.m_category = "" 'localizable text 
        Me.m_caption = "Ajustar ubicación banderolas"  'localizable text 
        Me.m_message = "Desplaza los nodos banderola al vertice final del eje_ZM del respectivo ramal" 'localizable text
        Me.m_toolTip = ""  'localizable text
        Me.m_name = ""   'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand1")

        Dim sCmdName As String = UCase("VELROLIX.cmd_MoverBanderolas")
        ' The uppercase ProgId is the lookup key; when the regional dictionary has it, its text
        ' replaces the default caption.
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sCmdName)) Then m_caption = g_oRegional.dControlTextDic.Item(UCase(sCmdName))


        Try
            ' The icon comes from an embedded resource named after the class,
            ' cmdAjustarBanderolas.bmp; a failure is only traced, so the command is still built,
            ' just without a bitmap.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            Me.m_bitmap = New System.Drawing.Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' The command stays disabled until a connection string exists, whatever m_enabled
            ' says.
            If g_oGlobals.sConnString Is Nothing Then Return False

            Return MyBase.Enabled

        End Get
    End Property

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then Return
        ' The cast runs before the ArcMap check, so a hook that is not an IApplication throws here
        ' instead of disabling the command.
        m_application = CType(hook, ESRI.ArcGIS.Framework.IApplication)
        g_App = m_application

        'Disable if it is not ArcMap
        If TypeOf hook Is ESRI.ArcGIS.ArcMapUI.IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If
    End Sub


    Public Overloads Overrides Sub OnClick()
        g_MxApp = g_App
        g_oGlobalsArcGis.oStatusBar = g_MxApp.statusBar

        Try

            ' The selection is read at click time, so the adjustment uses whatever simulation is
            ' chosen then.
            Dim sSimul As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)

            Call g_oGlobalsArcGis.AjustarBanderolas(sSimul)

        Catch ex As Exception
            ' Errors are shown with message and stack trace rather than passed back to ArcMap.
            MsgBox(ex.Message + ex.StackTrace)

        End Try

    End Sub
End Class
