' Defines the ArcMap menu "Perfiles y Ramales". It lists thirteen commands by ProgId in three
' blocks with separators between them, and registers itself in the ArcMap command-bar category
' when the assembly is registered for COM.
Imports System
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.ArcMapUI

<ProgId("VELROLIX.MnuPerfilesRamales"), ComClass(MnuPerfilesRamales.ClassId, MnuPerfilesRamales.InterfaceId, MnuPerfilesRamales.EventsId)> _
Public NotInheritable Class MnuPerfilesRamales
	Inherits BaseMenu

#Region "COM Registration Function(s)"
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

    Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
        ' The doubled braces escape to literal braces, so a GUID g becomes
        ' HKEY_CLASSES_ROOT\CLSID\{g}, the key form the category helper is given.
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        ' MxCommandBars is the category for menus and toolbars, whereas the tools in this document
        ' register under MxCommands.
        MxCommandBars.Register(regKey)
    End Sub
    Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxCommandBars.Unregister(regKey)
    End Sub

#End Region

    ''' <summary>
    ''' The three GUIDs feed the ComClass attribute; changing any of them registers the menu as a
    ''' different COM class.
    ''' </summary>
    Public Const ClassId As String = "8e7d9589-9451-4c41-8f35-23ad57065c65"
    Public Const InterfaceId As String = "a731ed53-28cb-4692-b037-5653347f872c"
    Public Const EventsId As String = "bcd5e1af-3cca-46f8-9ce4-24de9921259c"


    Public Sub New()
        MyBase.New()

        ' Items appear in the order they are added, and each string is the ProgId of a command
        ' class.
        AddItem("VELROLIX.cmdTab_Ramals")
        AddItem("VELROLIX.cmdPerfilesVentosasDesagues")
        AddItem("VELROLIX.cmdCreaPK")
        AddItem("VELROLIX.cmdFlagNodeBuscar")
        AddItem("VELROLIX.cmdEstacionesCrear")
        ' BeginGroup makes the next added item start a new group, so this separator falls between
        ' cmdEstacionesCrear and cmdGeneralizaEjesZM.
        BeginGroup() 'Separator

        AddItem("VELROLIX.cmdGeneralizaEjesZM")
        AddItem("VELROLIX.cmd_MoverBanderolas")
        AddItem("VELROLIX.cmdAjustaRamal")
        AddItem("VELROLIX.cmdAjustarAcometidas")
        AddItem("VELROLIX.cmdAjustar3rias")
        AddItem("VELROLIX.cmdSnapToArcos")


        BeginGroup() 'Separator
        AddItem("VELROLIX.cmdPerfilesTrans")
        AddItem("VELROLIX.cmdTab_SeccionTipo")
    End Sub

    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "Perfiles y Ramales"
        End Get
    End Property
    ''' <summary>
    ''' Name returns the same fixed text as Caption, and neither goes through the regional text
    ''' lookup that the tools use.
    ''' </summary>
    Public Overrides ReadOnly Property Name() As String
        Get
            Return "Perfiles y Ramales"
        End Get
    End Property
End Class
