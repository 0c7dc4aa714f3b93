' A COM-registered ArcMap menu that registers itself under MxCommandBars and exposes a fixed
' caption and name. Its constructor adds no items, so the menu has only the Caption and Name
' defined below.
#Region "Imports"
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.DataSourcesGDB

#End Region

''' <summary>
''' The ProgId VELROLIX.mnuAjustarRamels2 is the text ArcMap uses to find this menu, and Name
''' returns the same class name without the prefix.
''' </summary>
<ComClass(mnuAjustarRamels2.ClassId, mnuAjustarRamels2.InterfaceId, mnuAjustarRamels2.EventsId), _
     ProgId("VELROLIX.mnuAjustarRamels2")> _
Public NotInheritable Class mnuAjustarRamels2
        Inherits BaseMenu
        Public Const ClassId As String = "0ce7120f-34ba-46b6-9dca-bee063d1b98b"
        Public Const InterfaceId As String = "021cf5cd-debb-436c-a0b9-f4578ecd6858"
        Public Const EventsId As String = "090af26b-d3b3-4f64-99a1-42d8cce2a49b"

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

        ''' <summary>
        ''' Builds HKEY_CLASSES_ROOT\CLSID\{guid} from ClassId, read through registerType.GUID, and
        ''' adds it to the command bar category.
        ''' </summary>
        Private Shared Sub ArcGISCategoryRegistration(ByVal registerType As Type)
            Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
            MxCommandBars.Register(regKey)
        End Sub
        Private Shared Sub ArcGISCategoryUnregistration(ByVal registerType As Type)
            Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
            MxCommandBars.Unregister(regKey)
        End Sub

#End Region

        ''' <summary>
        ''' Calls no AddItem, so the menu holds no items.
        ''' </summary>
        Public Sub New()
        End Sub

    ''' <summary>
    ''' The caption is fixed text.
    ''' </summary>
    Public Overrides ReadOnly Property Caption() As String
        Get
            Return "My VB.Net Menu"
        End Get
    End Property

        ''' <summary>
        ''' The name is fixed text and is separate from the caption.
        ''' </summary>
        Public Overrides ReadOnly Property Name() As String
            Get
                Return "mnuAjustarRamels2"
            End Get
        End Property

    End Class
