Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.esriSystem
Imports System.Runtime.InteropServices
Imports System.Drawing

<ProgId("VELROLIX.cmdTuberias"), _
    ComClass(cmdTuberias.ClassId, cmdTuberias.InterfaceId, cmdTuberias.EventsId)> _
Public NotInheritable Class cmdTuberias
    Inherits BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' Must equal the Guid attribute on the class.
    ''' </summary>
    Public Const ClassId As String = "1a9ebe02-7dfe-45ae-9e14-1bf26d197a19"
    Public Const InterfaceId As String = "59eacbaa-15ce-47ed-89fc-277bd4997b1f"
    Public Const EventsId As String = "bf6a2ce1-f368-44ca-84b3-c87de3ddab85"
#End Region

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
        ' Doubled braces are literal braces, giving
        ' "HKEY_CLASSES_ROOT\CLSID\{1a9ebe02-7dfe-45ae-9e14-1bf26d197a19}".
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ControlsCommands.Register(regKey)
        MxCommands.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ControlsCommands.Unregister(regKey)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

#Region "class members"
    Private m_application As IApplication
    Private m_docEvents As IDocumentEvents_Event
#End Region

#Region "constructor"
    Public Sub New()
        MyBase.New()
        m_category = "" 'localizable text 
        m_caption = "Tabla de Tuberias" 'localizable text 
        m_message = "This should work in ArcMap/MapControl/PageLayoutControl"  'localizable text 
        m_toolTip = "" 'localizable text 
        m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand") 
        Try
            ' Embedded resource named "cmdTuberias.bmp". If it is missing, m_bitmap stays unset
            ' and only a trace line is written.
            Dim bitmapResourceName As String = Me.GetType.Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(Err.Description, "Invalid Bitmap")
        End Try

    End Sub
#End Region

#Region "override members"
    Public Overrides Sub OnCreate(ByVal hook As Object)

        ' With no hook, m_enabled keeps its default.
        If (Not hook Is Nothing) Then
            ' The cast runs before the ArcMap check, so a hook that does not implement
            ' IApplication throws here.
            m_application = CType(hook, IApplication)

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True

                'set the document variable to the current document
                g_pMxDoc = m_application.Document
            Else
                m_enabled = False
            End If

        End If

    End Sub

    Public Overrides Sub OnClick()

        ' The first click creates and shows the form, then makes the main application window its
        ' owner (SetWindowLong GWL_HWNDPARENT) so it stays with that window. A later click closes the
        ' form and drops the reference, and the click after that creates a new one.
        If theTuberiasForm Is Nothing Then
            theTuberiasForm = New frmTuberias()
            theTuberiasForm.Show()

            ' en esta línea hago la relación 
            ' entre el formulario y el arcMap
            ' gracias a esto no se mezclan 
            ' formas con el editor que el aplicativo
            '
            SetWindowLong(theTuberiasForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
        Else
            theTuberiasForm.Close()
            theTuberiasForm = Nothing
        End If

    End Sub


#End Region

End Class
