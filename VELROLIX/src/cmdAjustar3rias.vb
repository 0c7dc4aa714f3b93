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
<ComClass(cmdAjustar3rias.ClassId, cmdAjustar3rias.InterfaceId, cmdAjustar3rias.EventsId), _
 ProgId("VELROLIX.cmdAjustar3rias")> _
Public NotInheritable Class cmdAjustar3rias
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identity of this command; any change needs unregistering and registering again.
    ''' </summary>
    Public Const ClassId As String = "2d8b9e62-a2b8-4188-91cf-2283cc274358"
    Public Const InterfaceId As String = "70e46a8d-88a5-4dc7-8e01-38cb6b5af870"
    Public Const EventsId As String = "797264ab-f3bf-4a1b-99fe-66425d9dbd35"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Adds the class to the ArcMap commands category at COM registration so ArcMap can offer
    ''' it.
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
        ' Produces for example HKEY_CLASSES_ROOT\CLSID\{2d8b9e62-a2b8-4188-91cf-2283cc274358};
        ' the doubled braces are literal.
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
        MyBase.m_caption = "Ajustar terciarias a planta (Ejes_3ria)"  'localizable text
        ' This message is the only place the user is told that Red and Explotacio must be
        ' filled in on Ejes_3rias before running.
        MyBase.m_message = "Mueve nodos hidrante y toma, respectivamente a los vertices inicial y final de las geometrias de la capa Ejes_3rias. En la capa Ejes_3rias no olvide informar los campos [Red] y [Explotacio]"
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        ' The caption override is looked up by the upper-cased ProgId,
        ' VELROLIX.CMDAJUSTAR3RIAS.
        Dim sTmp As String = UCase("VELROLIX.cmdAjustar3rias")
        If g_oRegional.dControlTextDic.ContainsKey(UCase(sTmp)) Then
            MyBase.m_caption = g_oRegional.dControlTextDic.Item(UCase(sTmp))
        End If

        Try
            ' A missing cmdAjustar3rias.bmp resource is only traced; the command still loads
            ' without an image.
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
            ' Publishes the application in the shared g_App, which other commands read for the
            ' ArcMap window handle.
            g_App = m_application
            ' Only an ArcMap host enables the command.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' Feature classes are reloaded first so the adjustment works on the current project.
        g_oGlobalsArcGis.GetProjectFClasses(False)
        Dim s As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        ' With no network selected there is nothing to adjust.
        If s Is Nothing Then Exit Sub

        ' All the work is in Ajustar3rias; this command only supplies the selected network.
        g_oGlobalsArcGis.Ajustar3rias(s)
    End Sub
End Class
