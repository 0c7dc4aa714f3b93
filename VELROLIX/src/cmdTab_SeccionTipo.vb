' Implements an ArcMap command that toggles the Secciones Tipo table window. The first click
' creates frm_SeccionesTipo and shows it owned by the ArcMap main window. The next click closes it
' and clears the shared theSeccionesTipoForm variable, which is the only state behind the toggle.
' OnCreate stores the application in g_App and the map document in g_oGlobalsArcGis.oMxDoc, where
' other code, such as Tool_Ventosa's view refresh, reads it.
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Framework

<ComClass(cmdTab_SeccionTipo.ClassId, cmdTab_SeccionTipo.InterfaceId, cmdTab_SeccionTipo.EventsId), ProgId("VELROLIX.cmdTab_SeccionTipo")>
Public NotInheritable Class cmdTab_SeccionTipo
    Inherits BaseCommand

    Private m_docEvents As IDocumentEvents_Event

#Region "COM GUIDs"
    Public Const ClassId As String = "25a16ade-a3a3-4f7f-9e99-626cc9099bb3"
    Public Const InterfaceId As String = "6f980018-05c6-4aa3-8850-561490fb0569"
    Public Const EventsId As String = "bd556b7a-4789-46db-b7fe-89c92e043ded"
#End Region

    Private m_application As IApplication

    ''' <summary>
    ''' Required method for ArcGIS Component Category registration -
    ''' Do not modify the contents of this method with the code editor.
    ''' </summary>
#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)>
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryRegistration(registerType)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)>
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        ' Required for ArcGIS Component Category Registrar support
        ArcGISCategoryUnregistration(registerType)
    End Sub

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Register(regKey)
    End Sub

    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommands.Unregister(regKey)
    End Sub

#End Region

    Public Sub New()
        MyBase.m_category = ""  'localizable text 
        MyBase.m_caption = "Tabla: Secciones Tipo"  'localizable text
        MyBase.m_message = "Tabla: Secciones Tipo"  'localizable text 
        MyBase.m_toolTip = "Tabla: Secciones Tipo"  'localizable text 
        MyBase.m_name = "" 'unique id, non-localizable (e.g. "MyCategory_ArcMapCommand")
        Try
            Dim sControlId As String = "VELROLIX.cmdTab_SeccionTipo"
            ' Unlike Tool_Ventosa, a single key without suffix is looked up, and its value is used
            ' directly as the caption; message and tooltip keep their defaults.
            If g_oRegional.dControlTextDic.ContainsKey(UCase(sControlId)) Then
                MyBase.m_caption = g_oRegional.dControlTextDic.Item(UCase(sControlId))
            End If
            ' The caption lookup and the bitmap share one Try, so an exception in either leaves
            ' the bitmap unset and is only traced.
            Dim bitmapResourceName As String = Me.GetType().Name + ".bmp"
            MyBase.m_bitmap = New Bitmap(Me.GetType(), bitmapResourceName)
        Catch ex As Exception
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try
    End Sub


    Public Sub OnNewDocument()
    End Sub

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If Not hook Is Nothing Then

            m_application = CType(hook, IApplication)
            g_App = m_application

            'Disable if it is not ArcMap
            If TypeOf hook Is IMxApplication Then
                m_enabled = True
                ' This sets the shared document reference when the command is created in ArcMap;
                ' outside ArcMap it is left untouched.
                g_oGlobalsArcGis.oMxDoc = CType(m_application.Document, IMxDocument)
            Else
                m_enabled = False
            End If
        End If
    End Sub

    Public Overrides Sub OnClick()
        ' A non-Nothing variable is taken to mean the form is open, so the click closes it and
        ' resets the variable for the next toggle.
        If theSeccionesTipoForm Is Nothing Then
            theSeccionesTipoForm = New frm_SeccionesTipo
            ' The form is shown with the ArcMap hWnd as owner, and GWL_HWNDPARENT is then set to
            ' the same hWnd, so the form stays above the ArcMap window.
            theSeccionesTipoForm.Show(New Win32HWNDWrapper(CType(g_App.hWnd, IntPtr)))
            ModGenerals.SetWindowLong(theSeccionesTipoForm.Handle.ToInt32, GWL_HWNDPARENT, m_application.hWnd)
        Else
            theSeccionesTipoForm.Close()
            theSeccionesTipoForm = Nothing
        End If
    End Sub

    Public Overrides ReadOnly Property Enabled() As Boolean
        Get
            ' With no connection string the command is greyed out.
            If g_oGlobals.sConnString Is Nothing Then
                Enabled = False
            Else : Enabled = MyBase.Enabled
            End If

        End Get
    End Property
End Class
