' Registers an ArcMap command as a COM class and adds it to the ArcMap commands category, so
' ArcMap can list it. The constructor sets empty caption, category, message, tooltip and name
' values and tries to load an embedded bitmap named after the class. When ArcMap creates the
' command, OnCreate keeps the application hook and enables the command only when the host is
' ArcMap.
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports System.Runtime.InteropServices
Imports System.Drawing

Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
''' <summary>
''' Summary description for Command2.
''' </summary>
<ComClass(Command2.ClassId, Command2.InterfaceId, Command2.EventsId), _
 ProgId("VELROLIX.Command2")> _
Public NotInheritable Class Command2
    Inherits ESRI.ArcGIS.ADF.BaseClasses.BaseCommand

#Region "COM GUIDs"
    ''' <summary>
    ''' These GUIDs fix the COM identity in the registry, so changing them registers the command as
    ''' a new one.
    ''' </summary>
    Public Const ClassId As String = "99be2633-6dd5-4743-999b-5c4b04b2a042"
    Public Const InterfaceId As String = "169e87d1-fe7c-466c-9fe1-e0e91cdcaa7d"
    Public Const EventsId As String = "5bdbc0f5-82a1-46f6-8e2a-9d99200165cf"
#End Region

    Private m_application As IApplication

#Region "COM Registration Function(s)"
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
        ' The doubled braces produce literal braces, giving a key such as
        ' HKEY_CLASSES_ROOT\CLSID\{99be2633-...}.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Register(regKey)

    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ESRI.ArcGIS.ADF.CATIDs.MxCommands.Unregister(regKey)

    End Sub

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()
        Me.m_category = ""
        Me.m_caption = ""
        Me.m_message = ""
        Me.m_toolTip = ""
        Me.m_name = ""

        Try
            ' The resource name comes from the type name, so the bitmap must be embedded as
            ' Command2.bmp next to this type.
            Dim resourceName As String = Me.GetType().Name & ".bmp"
            m_bitmap = New Bitmap(Me.GetType, resourceName)
        Catch ex As Exception
            ' A missing bitmap is only traced, so the command is still built, just without an
            ' image.
            System.Diagnostics.Trace.WriteLine(ex.Message, "Invalid Bitmap")
        End Try

    End Sub

#End Region

    Public Overrides Sub OnCreate(ByVal hook As Object)
        If hook Is Nothing Then
            Return
        End If

        ' CType throws if the hook is not an IApplication, and then the enablement check below
        ' never runs.
        m_application = CType(hook, IApplication)

        'Disable if it is not ArcMap
        If TypeOf hook Is IMxApplication Then
            m_enabled = True
        Else
            m_enabled = False
        End If

    End Sub

    Public Overrides Sub OnClick()
    End Sub

End Class
