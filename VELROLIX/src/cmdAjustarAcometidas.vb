Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports System.Runtime.InteropServices
Imports System.Drawing
Imports System.Windows.Forms
Imports ESRI.ArcGIS.ADF.CATIDs

''' <summary>
''' Command that works in ArcMap/Map/PageLayout
''' </summary>
<ComClass(cmdAjustarAcometidas.ClassId, cmdAjustarAcometidas.InterfaceId, cmdAjustarAcometidas.EventsId), _
 ProgId("VELROLIX.cmdAjustarAcometidas")> _
Public NotInheritable Class cmdAjustarAcometidas
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' COM identity of this command; any change needs re-registration.
    ''' </summary>
    Public Const ClassId As String = "384177b8-95ab-4bb6-a8b7-7fd29e48658e"
    Public Const InterfaceId As String = "605e329a-917b-4e69-8f53-b6ab3de9e34c"
    Public Const EventsId As String = "7ec26ece-8a12-4117-a054-058b3d5658d1"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
    ''' <summary>
    ''' Registration puts the class in the ArcMap commands category so it can be added to a toolbar.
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
        ' The key comes out as HKEY_CLASSES_ROOT\CLSID\{384177b8-95ab-4bb6-a8b7-7fd29e48658e}; the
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
        MyBase.m_caption = "Ajustar Acometidas a planta (Ejes_Acometidas)"  'localizable text
        ' Tells the user that Red and Agrupacio must be filled in on Ejes_Acometidas before
        ' running.
        MyBase.m_message = "Mueve nodos hidrante al vertices final de las geometrias de la capa Ejes_Acometidas. En la capa Ejes_Acometidas no olvide informar los campos [Red] y [Agrupacio]"
        MyBase.m_toolTip = "" 'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")

        Try
            ' The resource name follows the class name; a failed load is only traced and leaves
            ' the button without an image.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then
            m_application = hook
            ' Enabled only under ArcMap; a null hook leaves the base state unchanged.
            If TypeOf hook Is IMxApplication Then
                MyBase.m_enabled = True
            Else
                MyBase.m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' Reloads the feature classes before the selected network is read.
        g_oGlobalsArcGis.GetProjectFClasses(False)

        Dim s As String = getSelectedTextFromCombo(theRedesListCtrl.cbxSimuls, True)
        ' Exits when no network is selected in the combo.
        If s Is Nothing Then Exit Sub

        ' The command only passes the selected network; the node moves are done by
        ' AjustarAcometidas.
        g_oGlobalsArcGis.AjustarAcometidas(s)
    End Sub
End Class
