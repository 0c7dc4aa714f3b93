Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing

''' <summary>
''' Start of the add-in: the host creates cSigoExtension before any toolbar, and its Startup
''' fills the globals that every command reads.
''' </summary>
Module modSigoExtension

    ''' <summary>Network selector of the toolbar.</summary>
    Public theRedesListCtrl As ctlRedesList

    ''' <summary>
    ''' Fills the globals: settings and project paths (g_oGlobals), texts (g_oRegional), licence
    ''' (g_oLicense), host objects and project classes (g_oGlobalsArcGis) and the network
    ''' selector. The project is the geodatabase of the document's layers when it has one;
    ''' otherwise the one the settings name (sSimulPath\sSimulName).
    ''' </summary>
    Public Sub StartSigo(ByVal oApp As IApplication)
        g_App = oApp
        g_MxApp = oApp
        g_pMxDoc = oApp.Document
        g_StatusBar = oApp.StatusBar
        g_AppWindow = System.Windows.Forms.Control.FromHandle(New IntPtr(oApp.hWnd))

        Dim sSimulPath As String = My.Settings.sSimulPath
        Dim sSimulName As String = My.Settings.sSimulName
        Dim sDocGeo As String = GetDocumentGeoPath(g_pMxDoc)
        If sDocGeo <> "" Then
            sSimulPath = Path.GetDirectoryName(Path.GetDirectoryName(sDocGeo))
            sSimulName = Path.GetFileName(Path.GetDirectoryName(sDocGeo))
        End If

        g_oGlobals = New cGlobals(My.Settings.sDatosPath, sSimulPath, sSimulName, My.Settings.sEpanetPath)
        g_oRegional = New cRegional(g_oGlobals.sDatosPath, My.Settings.sIdioma)
        g_oGlobals.oRegional = g_oRegional
        g_oLicense = New cLicense(g_oGlobals)
        g_oGlobalsArcGis = New cGlobalsArcMap(oApp, g_oGlobals)
        g_GP = New GeoProcessor
        g_GP.OverwriteOutput = True

        g_SimulPath = g_oGlobals.sSimulPath
        g_Simul = g_oGlobals.sSimulName
        g_GeoPath = g_oGlobals.sGeoPath
        g_DatosPath = g_oGlobals.sDatosPath
        g_ENNetFile = g_oGlobals.sENNetFile

        If Not g_oGlobals.sGeoPath Is Nothing Then g_oGlobalsArcGis.GetProjectFClasses(False)

        theRedesListCtrl = New ctlRedesList
        theRedesListCtrl.RefreshRedes()

        If Not g_StatusBar Is Nothing Then
            Dim sMsg As String = "Versión " & g_oGlobals.sVersion & "." & g_oGlobals.sSubVersion
            If g_oLicense.bDemoMode Then sMsg = sMsg & " - MODO DEMO (redes de hasta " & g_oLicense.nMaxNodes & " nodos)"
            g_StatusBar.Message(0) = sMsg
        End If
    End Sub

    ''' <summary>Lets go of the host objects and the project when the host closes the add-in.</summary>
    Public Sub ShutdownSigo()
        CloseGeoCon()
        If Not theRedesListCtrl Is Nothing Then theRedesListCtrl.Dispose()
        theRedesListCtrl = Nothing
        g_oGlobalsArcGis = Nothing
        g_GP = Nothing
        g_App = Nothing
        g_MxApp = Nothing
        g_pMxDoc = Nothing
        g_StatusBar = Nothing
    End Sub

    ''' <summary>Refreshes the toolbar's network selector from the open project.</summary>
    Public Sub FillToolbarRedesList()
        If theRedesListCtrl Is Nothing Then Exit Sub
        theRedesListCtrl.RefreshRedes()
    End Sub

    ''' <summary>
    ''' Path of the personal geodatabase (.mdb) of the first feature layer of the document's map,
    ''' or "" when the map has none.
    ''' </summary>
    Private Function GetDocumentGeoPath(ByVal oMxDoc As IMxDocument) As String
        If oMxDoc Is Nothing OrElse oMxDoc.FocusMap Is Nothing Then Return ""
        Dim oMap As IMap = oMxDoc.FocusMap
        For i As Integer = 0 To oMap.LayerCount - 1
            If TypeOf oMap.Layer(i) Is IFeatureLayer Then
                Dim oFClass As IFeatureClass = CType(oMap.Layer(i), IFeatureLayer).FeatureClass
                If oFClass Is Nothing Then Continue For
                Dim sPath As String = CType(oFClass, IDataset).Workspace.PathName
                If sPath.EndsWith(".mdb", StringComparison.OrdinalIgnoreCase) Then Return sPath
            End If
        Next
        Return ""
    End Function

End Module

''' <summary>
''' The add-in's extension. The host creates it (category MxExtension) when it starts, before
''' the toolbars, and passes the application to Startup.
''' </summary>
<Guid("e42cacb5-cadc-47bb-9bbe-b6e91aee0dba"), ClassInterface(ClassInterfaceType.None), ProgId("VELROLIX.cSigoExtension")> _
Public Class cSigoExtension
    Implements IExtension

#Region "COM Registration Function(s)"
    <ComRegisterFunction(), ComVisible(False)> _
    Public Shared Sub RegisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxExtension.Register(regKey)
    End Sub

    <ComUnregisterFunction(), ComVisible(False)> _
    Public Shared Sub UnregisterFunction(ByVal registerType As Type)
        Dim regKey As String = String.Format("HKEY_CLASSES_ROOT\CLSID\{{{0}}}", registerType.GUID)
        MxExtension.Unregister(regKey)
    End Sub
#End Region

    Public ReadOnly Property Name() As String Implements IExtension.Name
        Get
            Return "SigoExtension"
        End Get
    End Property

    Public Sub Startup(ByRef initializationData As Object) Implements IExtension.Startup
        StartSigo(CType(initializationData, IApplication))
    End Sub

    Public Sub Shutdown() Implements IExtension.Shutdown
        ShutdownSigo()
    End Sub

End Class
