Option Compare Text

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.Display
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geometry

''' <summary>
''' Globals of the add-in. The extension (cSigoExtension) fills them when the host creates it,
''' before any command or tool is built, so every OnCreate can read them.
''' </summary>
Module ModVar

    ''' <summary>Kind of irrigation network, as stored in Meta.Tipo_red.</summary>
    Public Enum TipoProj
        Reg_Demanda = 0
        Reg_Turnos = 1
        Reg_Interior = 2
    End Enum

    ' ---- Objetos globales (los llena la extensión al arrancar) ----
    Public g_oGlobalsArcGis As cGlobalsArcMap
    Public g_oGlobals As cGlobals
    Public g_oRegional As cRegional
    Public g_oLicense As cLicense
    Public g_App As IApplication
    Public g_MxApp As IApplication
    Public g_pMxDoc As IMxDocument
    Public g_StatusBar As ESRI.ArcGIS.esriSystem.IStatusBar
    Public g_AppWindow As System.Windows.Forms.IWin32Window
    Public g_GP As IGeoProcessor

    ' ---- Proyecto ----
    Public g_Tipo_proj As TipoProj

    ' ---- Rutas y conexión (copias de g_oGlobals para el código antiguo) ----
    Public g_SimulPath As String
    Public g_Simul As String
    Public g_GeoPath As String
    Public g_DatosPath As String
    Public g_ENNetFile As String
    Public g_strWSType As String
    Public g_workspace As IWorkspace
    Public g_GeoCon As Object
    Public g_ArcFClass As IFeatureClass
    Public g_NodFClass As IFeatureClass
    Public g_ParFClass As IFeatureClass

    ' ---- Estado del ratón y de la edición en el mapa ----
    Public g_MousePoint As IPoint
    Public g_pNewlinefeedback As INewLineFeedback
    Public g_hasMouseMoved As Boolean
    Public g_ClickRed As String
    Public g_theEditingRed As String
    Public g_theEditingSUBRed As String
    Public g_theIniPerfilNode As String = ""
    Public g_theFinPerfilNode As String = ""

    ' ---- Filtros y parámetros de cálculo ----
    Public g_ParQueryDef As String = ""
    Public g_NodosQueryDef As String = ""
    Public g_ArcosQueryDef As String = ""
    Public g_dpkPerfilesT As Double = 20
    Public g_PKMinTickdL As Integer = 10
    Public g_PKMajTickdL As Integer = 100
    Public g_PKMinTickL As Integer = 2
    Public g_PKMajTickL As Integer = 5
    Public g_CreateEnetInputFile As Boolean = True

    ' ---- Resultados de EPANET ----
    Public g_ENResultsDic As Dictionary(Of String, Object)
    Public g_ENResultsDic1 As Dictionary(Of String, Object)
    Public g_ENResultsDic2 As Dictionary(Of String, Object)
    Public g_ENResultsDic3 As Dictionary(Of String, Double)
    Public g_ENResultsDic4 As Dictionary(Of String, Object)
    Public g_ENResultsDic5 As Dictionary(Of String, Object)
    Public g_ENResultsDic6 As Dictionary(Of String, Object)

    ''' <summary>
    ''' Opens the geodatabase at sGeoPath into g_workspace (legacy code runs its SQL there).
    ''' </summary>
    Public Sub OpenGeoCon(ByVal sGeoPath As String)
        If Not g_workspace Is Nothing Then Exit Sub
        If Not g_oGlobalsArcGis Is Nothing AndAlso Not g_oGlobalsArcGis.oWorkspace Is Nothing _
           AndAlso g_oGlobalsArcGis.oWorkspace.PathName = sGeoPath Then
            g_workspace = g_oGlobalsArcGis.oWorkspace
        Else
            g_workspace = cGlobalsArcMap.OpenGeoWorkspace(sGeoPath)
        End If
    End Sub

    ''' <summary>Forgets the workspace opened by OpenGeoCon.</summary>
    Public Sub CloseGeoCon()
        g_workspace = Nothing
    End Sub

    ''' <summary>Closes the OLE DB connection to the geodatabase, if one is open.</summary>
    Public Sub CloseOLEDBGeoCon()
        If g_GeoCon Is Nothing Then Exit Sub
        Try
            g_GeoCon.Close()
        Catch ex As Exception
            Trace.WriteLine(ex.Message, "CloseOLEDBGeoCon")
        End Try
        g_GeoCon = Nothing
    End Sub

End Module
